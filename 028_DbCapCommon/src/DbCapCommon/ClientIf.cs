/*
 * Lets the client run one set of operations against either of two back ends: a .NET remoting
 * object (DbCapRemote.ClientInteractiveDef, DocumentDef or TemplateDef) or a WCF client
 * (IWCFClient, wcfDocumentProxy or wcfTemplateProxy). Each Try method first checks the shared
 * static ConnectionFaulted flag and, if it is set, fails at once with a fixed message. Otherwise
 * it tests the runtime type of the object passed in, casts it and forwards the arguments to the
 * matching remote member. Any exception on the way is caught, turned into strerrmsg by
 * Globals.FormattedErrorMessage, and sets ConnectionFaulted, so one failure makes later checking
 * calls fail fast until the flag is cleared. Where remoting passes untyped System.Array values,
 * the WCF branch converts to or from typed arrays, and some operations reply "Function unsupported
 * by remoting" to a remoting object.
 */
using System;
using System.ServiceModel;
using System.Data;

namespace DbCapCommon
{
	/// <summary>
	/// Has no instance state: every member is static and each call reads or writes the one
	/// ConnectionFaulted flag. The `is` test is false for null, so a null client or document object
	/// takes the WCF branch. There, calling a member on the null cast throws
	/// NullReferenceException, which the catch records as a connection fault. An object of any
	/// third type makes the cast throw InvalidCastException, with the same effect.
	/// </summary>
	public class ClientIf
	{
		/// <summary>
		/// Process-wide and public, so code outside this class can read and reset it. Every catch
		/// block here sets it to true, and while it is true every method that checks it returns its
		/// failure value without contacting the back end. Within this class, only the
		/// document-object TryDeleteDocument overload assigns false without checking it first, so
		/// that method can clear an earlier fault.
		/// </summary>
		public static bool ConnectionFaulted=false;

		/// <summary>
		/// Text placed in strerrmsg when a call is refused because ConnectionFaulted is already
		/// set. It lets a caller tell a refusal from a message written by a remote member or built
		/// from an exception by Globals.FormattedErrorMessage.
		/// </summary>
		private const string commerr = "Communication channel at faulted state";
		
		/// <summary>
		/// Fetches candidate strings from a document object into arrcandidates. Unlike the
		/// client-level methods, it dispatches on DocumentDef versus wcfDocumentProxy. The boolean
		/// returned is the remote member's own result, and strerrmsg may carry the remote side's
		/// message.
		/// </summary>
		public static bool TryGetCandidates(object objdocdef, ref string[] arrcandidates, ref string strerrmsg)
		{
		  // Fail-fast path: after any earlier exception the back end is not contacted at all, and
		  // arrcandidates is left exactly as the caller passed it.
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool result=false;

			   // A DocumentDef goes over remoting; anything else, null included, is cast to
			   // wcfDocumentProxy. The cast throws for a third type and the catch then treats it
			   // like a lost channel.
			   if (objdocdef is DbCapRemote.DocumentDef)
			       result=((DbCapRemote.DocumentDef)objdocdef).GetCandidates(ref arrcandidates,ref strerrmsg);
			   else
			       result=((wcfDocumentProxy)objdocdef).GetCandidates(ref arrcandidates,ref strerrmsg);

			   return result;

     }
            catch (System.Exception ex)
            {
				// Any exception, from the transport, the remote code or the cast, marks the shared
				// channel as broken for every later call, not only for calls on this object.
				ConnectionFaulted=true;
				// The formatted exception text replaces whatever the remote member may already
				// have written into strerrmsg before it threw.
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
		
		/// <summary>
		/// Closes the remote session held by objclidef. The result is true whenever the close
		/// returns without throwing, because this method does not use any value CloseSession or
		/// wcfCloseSession might return.
		/// </summary>
		public static bool TryCloseSession(object objclidef,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{	
              // Debug entries bracket the close. When the close throws, the completion entry is
              // skipped, so a start entry with no completion entry marks a failed close.
              Globals.LogClientDebugMessage("ClientIf.TryCloseSession");

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       ((DbCapRemote.ClientInteractiveDef)objclidef).CloseSession();
			   else
   			     ((IWCFClient)objclidef).wcfCloseSession();

               Globals.LogClientDebugMessage("ClientIf.TryCloseSession complete");
			   
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

		
		// Session data transfer
		public static bool TryDiagGetData(object objclidef,int numbytes,ref byte[] gotbytes,ref string strerrmsg)
		{
		  // Reads diagnostic bytes into gotbytes through the ref parameter and returns true as
		  // soon as the remote call comes back. Nothing here checks that gotbytes really holds
		  // numbytes bytes, or that it is not null afterwards.
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   // Both branches fill the caller's gotbytes reference in place. On the refused and
			   // exception paths gotbytes keeps the value the caller passed in.
			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       ((DbCapRemote.ClientInteractiveDef)objclidef).DiagGetData(numbytes,ref gotbytes);
			   else
			       ((IWCFClient)objclidef).wcfDiagGetData(numbytes,ref gotbytes);
			   
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
		
		
		/// <summary>
		/// Same transfer as the ref overload, but the bytes are the return value. Null means the
		/// call was refused or threw, and strerrmsg says which. The WCF branch uses
		/// wcfDiagGetData2, a different contract member from the ref overload.
		/// </summary>
		public static byte[] TryDiagGetData(object objclidef,int numbytes,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return null;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   // Each branch returns straight from inside the try. An exception during the remote
			   // read therefore still reaches the catch, which returns null.
			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       return ((DbCapRemote.ClientInteractiveDef)objclidef).DiagGetData(numbytes);
			   else
				   return ((IWCFClient)objclidef).wcfDiagGetData2(numbytes);
			   
     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return null;
            }
     }
    }
		
		        /// <summary>
		        /// Sends putbytes with the separately given length numbytes. Both are passed on
		        /// unchanged, so any mismatch between numbytes and putbytes.Length is left to the
		        /// remote side. True means only that no exception occurred.
		        /// </summary>
		        public static bool TryDiagPutData(object objclidef, int numbytes, byte[] putbytes, ref string strerrmsg)
        {
            if (ConnectionFaulted)
            {
                strerrmsg = commerr;
                return false;
            }
            else
            {

			    ConnectionFaulted=false;

                try
                {
                    if (objclidef is DbCapRemote.ClientInteractiveDef)
                        ((DbCapRemote.ClientInteractiveDef)objclidef).DiagPutData(numbytes, putbytes);
                    else
                        ((IWCFClient)objclidef).wcfDiagPutData(numbytes, putbytes);
           			   
			        return true; 

                }
                catch (System.Exception ex)
                {
                    ConnectionFaulted=true;
					strerrmsg=Globals.FormattedErrorMessage(ex);
                    return false;
                }
            }
        }
				
		/// <summary>
		/// Asks the back end for a new queue ID, written into docid. The boolean is the remote
		/// member's own result. A false result with ConnectionFaulted still clear therefore means
		/// the server declined, while a false result with the flag set means the call was refused
		/// or threw.
		/// </summary>
		public static bool TryAllocateQueueID(object objclidef,ref int docid, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   // docid is passed by ref to both transports, so its incoming value reaches the
			   // remote side as well as receiving the new ID.
			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).AllocateQueueID(ref docid, ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfAllocateQueueID(ref docid, ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
		
		/// <summary>
		/// Adds a queue entry for docid with its scanner and capture profile names, page count and
		/// tags. All values are forwarded unchanged, and the remote boolean is returned as is.
		/// </summary>
		public static bool TryAddQueueEntry(object objclidef,int docid, string scannerprofile, string dbcprofile, int pagecount, string tags, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).AddQueueEntry(docid,scannerprofile,dbcprofile,pagecount,tags,ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfAddQueueEntry(docid,scannerprofile,dbcprofile,pagecount,tags,ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
		
		        /// <summary>
		        /// Extended form of TryAddQueueEntry that also sends priority, dbtype and password.
		        /// The arguments keep their order for both transports, and the remote result is
		        /// passed back unchanged.
		        /// </summary>
		        public static bool TryAddQueueEntryEx(object objclidef, int docid, string scannerprofile, string dbcprofile, int pagecount, string tags,int priority, int dbtype, string password, ref string strerrmsg)
        {
            if (ConnectionFaulted)
            {
                strerrmsg = commerr;
                return false;
            }
            else
            {

                ConnectionFaulted = false;

                try
                {
                    bool success = false;

                    if (objclidef is DbCapRemote.ClientInteractiveDef)
                        success = ((DbCapRemote.ClientInteractiveDef)objclidef).AddQueueEntryEx(docid, scannerprofile, dbcprofile, pagecount, tags, priority, dbtype, password, ref strerrmsg);
                    else
                        success = ((IWCFClient)objclidef).wcfAddQueueEntryEx(docid, scannerprofile, dbcprofile, pagecount, tags, priority, dbtype, password, ref strerrmsg);

                    return success;

                }
                catch (System.Exception ex)
                {
                    ConnectionFaulted = true;
                    strerrmsg = Globals.FormattedErrorMessage(ex);
                    return false;
                }
            }
        }
    

		/// <summary>
		/// Posts an export for docid. dbcstate, nstatus and strstatus are ref, so the back end can
		/// send state and status back along with its boolean result. They stay untouched when the
		/// call is refused.
		/// </summary>
		public static bool TryExportDocumentPost(object objclidef,int docid,ref int dbcstate, ref int nstatus, ref string strstatus, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).ExportDocumentPost(docid,ref dbcstate, ref nstatus, ref strstatus,ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfExportDocumentPost(docid,ref dbcstate, ref nstatus, ref strstatus,ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
		
		        /// <summary>
		        /// Variant that also returns lockedoutdata. Only the WCF branch uses that
		        /// parameter: the remoting branch calls the same ExportDocumentPost as the simpler
		        /// overload, so on remoting lockedoutdata comes back unchanged.
		        /// </summary>
		        public static bool TryExportDocumentPost(object objclidef, int docid, ref int dbcstate, ref int nstatus, ref string strstatus, ref Array lockedoutdata, ref string strerrmsg)
        {
            if (ConnectionFaulted)
            {
                strerrmsg = commerr;
                return false;
            }
            else
            {

                ConnectionFaulted = false;

                try
                {
                    bool success = false;

                    if (objclidef is DbCapRemote.ClientInteractiveDef)
                        success = ((DbCapRemote.ClientInteractiveDef)objclidef).ExportDocumentPost(docid, ref dbcstate, ref nstatus, ref strstatus, ref strerrmsg);
                    else
                    {
                        // The WCF contract takes string[], so the untyped Array is reinterpreted
                        // as the same reference. Null or a string[] passes; any other array type
                        // throws InvalidCastException, which the catch below counts as a
                        // connection fault.
                        string[] lockedoutdata_obj = (string[])(object)lockedoutdata;
                        success = ((IWCFClient)objclidef).wcfExportDocumentPostEx(docid, ref dbcstate, ref nstatus, ref strstatus, ref lockedoutdata_obj, ref strerrmsg);
                        // Copied back whether or not success is true, so after a false result the
                        // caller still sees what the WCF call left in the array.
                        lockedoutdata = lockedoutdata_obj;
                    }
                    return success;

                }
                catch (System.Exception ex)
                {
                    ConnectionFaulted = true;
                    strerrmsg = Globals.FormattedErrorMessage(ex);
                    return false;
                }
            }
        }

		/// <summary>
		/// Deletes docid on the server with a reason message. Status number, status text and state
		/// come back through the ref parameters. This overload works on the client object and
		/// honours the fault flag, unlike the document-object overload further down.
		/// </summary>
		public static bool TryDeleteDocument(object objclidef,int docid,string message,ref int nstatus, ref string strstatus,
			                                 ref int dbcstate, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryDeleteDocument");
			   bool success=false;

			   // The two transports take the ref parameters in the same order: nstatus, strstatus,
			   // dbcstate, then strerrmsg.
			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).DeleteDocument(docid,message,ref nstatus,ref strstatus,ref dbcstate, ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfDeleteDocument(docid,message,ref nstatus,ref strstatus, ref dbcstate, ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryDeleteDocument completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
				
		        /// <summary>
		        /// Overload that carries lockedoutdata to both back ends. Remoting gets the raw
		        /// Array by ref; WCF gets it reinterpreted as string[] and the result is written
		        /// back afterwards.
		        /// </summary>
		        public static bool TryDeleteDocument(object objclidef, int docid, string message, ref Array lockedoutdata, ref int nstatus, ref string strstatus, ref int dbcstate, ref string strerrmsg)
        {
            if (ConnectionFaulted)
            {
                strerrmsg = commerr;
                return false;
            }
            else
            {

                ConnectionFaulted = false;

                try
                {
                    bool success = false;

                    if (objclidef is DbCapRemote.ClientInteractiveDef)
                        success = ((DbCapRemote.ClientInteractiveDef)objclidef).DeleteDocument(docid, message, ref lockedoutdata, ref nstatus, ref strstatus, ref dbcstate, ref strerrmsg);
                    else
                    {
                        // Same Array-to-string[] reinterpretation as in the export overload. A
                        // non-string array throws here, before any remote call is made.
                        string[] lockedoutdata_obj = (string[])(object)lockedoutdata;
                        success = ((IWCFClient)objclidef).wcfDeleteDocumentEx(docid, message, ref lockedoutdata_obj, ref nstatus, ref strstatus, ref dbcstate, ref strerrmsg);
                        lockedoutdata = lockedoutdata_obj;
                    }
                    return success;

                }
                catch (System.Exception ex)
                {
                    ConnectionFaulted = true;
                    strerrmsg = Globals.FormattedErrorMessage(ex);
                    return false;
                }
            }
        }
        		
		/// <summary>
		/// Returns the remote path string, or null when the call is refused or throws. A successful
		/// call may also hand back null from the back end; checking ConnectionFaulted afterwards
		/// separates the two cases.
		/// </summary>
		public static string TryGetRemotePath(object objclidef,ref string strerrmsg)
        {
            if (ConnectionFaulted)
            {
                strerrmsg = commerr;
                return null;
            }
            else
            {

                ConnectionFaulted = false;

                try
                {
                    string success = "";

                    if (objclidef is DbCapRemote.ClientInteractiveDef)
                        success = ((DbCapRemote.ClientInteractiveDef)objclidef).GetRemotePath();
                    else
                        success = ((IWCFClient)objclidef).wcfGetRemotePath();

                    return success;

                }
                catch (System.Exception ex)
                {
                    ConnectionFaulted = true;
                    strerrmsg = Globals.FormattedErrorMessage(ex);
                    return null;
                }
            }
        }

		/// <summary>
		/// Validates docid in the given slot through whichever transport objclidef uses. Whatever
		/// boolean the remote side gives is returned unchanged.
		/// </summary>
		public static bool TryValidateDocument(object objclidef,int docid, int slot, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).ValidateDocument(docid,slot,ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfValidateDocument(docid,slot,ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
				
			  /// <summary>
			  /// Overload that also exchanges lockedoutdata. Remoting receives the Array itself.
			  /// WCF receives the same array typed as string[], through wcfValidateDocumentEx, and
			  /// the result is assigned back to the caller's parameter.
			  /// </summary>
			  public static bool TryValidateDocument(object objclidef,int docid, int slot, 
			                                        ref Array lockedoutdata,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).ValidateDocument(docid,slot,ref lockedoutdata,ref strerrmsg);
			   else
			   {
			       // A null lockedoutdata passes through the cast as null, so the WCF member sees
			       // null and may replace it.
			       string[] lockedoutdata_obj=(string[])(object)lockedoutdata;
			       success=((IWCFClient)objclidef).wcfValidateDocumentEx(docid,slot, ref lockedoutdata_obj,ref strerrmsg);
			       lockedoutdata=lockedoutdata_obj;
			   }

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }

			  /// <summary>
			  /// Batch form of document validation. The whole list of string arrays goes to the
			  /// back end as one argument in one call, so one exception faults the connection for
			  /// the entire batch.
			  /// </summary>
			  public static bool TryValidateDocuments(object objclidef,System.Collections.Generic.List<String[]> docids,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).ValidateDocuments(docids,ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfValidateDocuments(docids,ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
			  
			    /// <summary>
			    /// Clears locks for the listed entries in one remote request. An empty or null list
			    /// is forwarded as is; whatever it means is decided remotely.
			    /// </summary>
			    public static bool TryClearLocks(object objclidef,System.Collections.Generic.List<String[]> docids,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).ClearLocks(docids,ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfClearLocks(docids,ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
			  
			  	/// <summary>
			  	/// Sends the listed entries for reprocessing in one call and returns the remote
			  	/// result. Nothing here inspects the list before sending it.
			  	/// </summary>
			  	public static bool TryReprocessDocuments(object objclidef,System.Collections.Generic.List<String[]> docids,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).ReprocessDocuments(docids,ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfReprocessDocuments(docids,ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
				
	/// <summary>
	/// Accepts docid in the given slot. The remote boolean and any message it writes into strerrmsg
	/// are passed straight back.
	/// </summary>
	public static bool TryAcceptDocument(object objclidef,int docid,int slot,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).AcceptDocument(docid,slot,ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfAcceptDocument(docid, slot, ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
	
	
		        /// <summary>
		        /// Accept variant carrying lockedoutdata. Remoting uses the Array overload of
		        /// AcceptDocument. WCF uses wcfAcceptDocumentEx with the array typed as string[],
		        /// and the value is copied back regardless of the result.
		        /// </summary>
		        public static bool TryAcceptDocument(object objclidef, int docid, int slot, ref Array lockedoutdata, ref string strerrmsg)
        {
            if (ConnectionFaulted)
            {
                strerrmsg = commerr;
                return false;
            }
            else
            {

                ConnectionFaulted = false;

                try
                {
                    bool success = false;

                    if (objclidef is DbCapRemote.ClientInteractiveDef)
                        success = ((DbCapRemote.ClientInteractiveDef)objclidef).AcceptDocument(docid, slot, ref lockedoutdata, ref strerrmsg);
                    else
                    {
                        string[] lockedoutdata_obj = (string[])(object)lockedoutdata;
                        success = ((IWCFClient)objclidef).wcfAcceptDocumentEx(docid, slot, ref lockedoutdata_obj, ref strerrmsg);
                        lockedoutdata = lockedoutdata_obj;
                    }
                    return success;

                }
                catch (System.Exception ex)
                {
                    ConnectionFaulted = true;
                    strerrmsg = Globals.FormattedErrorMessage(ex);
                    return false;
                }
            }
        }
		        /// <summary>
		        /// Batch accept: the list goes out in a single call, and the remote result covers
		        /// the whole list.
		        /// </summary>
		        public static bool TryAcceptDocuments(object objclidef, System.Collections.Generic.List<String[]> docids, ref string strerrmsg)
        {
            if (ConnectionFaulted)
            {
                strerrmsg = commerr;
                return false;
            }
            else
            {

                ConnectionFaulted = false;

                try
                {
                    bool success = false;

                    if (objclidef is DbCapRemote.ClientInteractiveDef)
                        success = ((DbCapRemote.ClientInteractiveDef)objclidef).AcceptDocuments(docids, ref strerrmsg);
                    else
                        success = ((IWCFClient)objclidef).wcfAcceptDocuments(docids, ref strerrmsg);

                    return success;

                }
                catch (System.Exception ex)
                {
                    ConnectionFaulted = true;
                    strerrmsg = Globals.FormattedErrorMessage(ex);
                    return false;
                }
            }
        }
		                /// <summary>
		                /// Reinstates docid in the given slot; strmsg is forwarded to the back end
		                /// alongside the identifiers.
		                /// </summary>
		                public static bool TryReinstateDocument(object objclidef, int docid, int slot, string strmsg, ref string strerrmsg)
        {
            if (ConnectionFaulted)
            {
                strerrmsg = commerr;
                return false;
            }
            else
            {

                ConnectionFaulted = false;

                try
                {
                    bool success = false;

                    if (objclidef is DbCapRemote.ClientInteractiveDef)
                        success = ((DbCapRemote.ClientInteractiveDef)objclidef).ReinstateDocument(docid, slot, strmsg, ref strerrmsg);
                    else
                        success = ((IWCFClient)objclidef).wcfReinstateDocument(docid, slot, strmsg, ref strerrmsg);

                    return success;

                }
                catch (System.Exception ex)
                {
                    ConnectionFaulted = true;
                    strerrmsg = Globals.FormattedErrorMessage(ex);
                    return false;
                }
            }
        }
		
				        /// <summary>
				        /// Reinstate variant that also returns lockedoutdata. Both transports use
				        /// it, WCF through a string[] reinterpretation of the same array.
				        /// </summary>
				        public static bool TryReinstateDocument(object objclidef, int docid, int slot, string strmsg, ref Array lockedoutdata,ref string strerrmsg)
        {
            if (ConnectionFaulted)
            {
                strerrmsg = commerr;
                return false;
            }
            else
            {

                ConnectionFaulted = false;

                try
                {
                    bool success = false;

                    if (objclidef is DbCapRemote.ClientInteractiveDef)
                        success = ((DbCapRemote.ClientInteractiveDef)objclidef).ReinstateDocument(docid, slot, strmsg, ref lockedoutdata, ref strerrmsg);
                    else
                    {
                        string[] lockedoutdata_obj = (string[])(object)lockedoutdata;
                        success = ((IWCFClient)objclidef).wcfReinstateDocumentEx(docid, slot, strmsg, ref lockedoutdata_obj, ref strerrmsg);
                        lockedoutdata = lockedoutdata_obj;
                    }

                    return success;

                }
                catch (System.Exception ex)
                {
                    ConnectionFaulted = true;
                    strerrmsg = Globals.FormattedErrorMessage(ex);
                    return false;
                }
            }
        }
	  
		        /// <summary>
		        /// Batch reinstate over a list of string arrays. The result is whatever the single
		        /// remote call reports for the list.
		        /// </summary>
		        public static bool TryReinstateDocuments(object objclidef, System.Collections.Generic.List<string[]> docids, ref string strerrmsg)
        {
            if (ConnectionFaulted)
            {
                strerrmsg = commerr;
                return false;
            }
            else
            {

                ConnectionFaulted = false;

                try
                {
                    bool success = false;

                    if (objclidef is DbCapRemote.ClientInteractiveDef)
                        success = ((DbCapRemote.ClientInteractiveDef)objclidef).ReinstateDocuments(docids, ref strerrmsg);
                    else
                        success = ((IWCFClient)objclidef).wcfReinstateDocuments(docids, ref strerrmsg);

                    return success;

                }
                catch (System.Exception ex)
                {
                    ConnectionFaulted = true;
                    strerrmsg = Globals.FormattedErrorMessage(ex);
                    return false;
                }
            }
        }
		
		                         /// <summary>
		                         /// Deletes every listed entry in one call, with one shared message
		                         /// strmsg. A thrown exception leaves no per-entry result.
		                         /// </summary>
		                         public static bool TryDeleteDocuments(object objclidef, System.Collections.Generic.List<string[]> docids, string strmsg, ref string strerrmsg)
        {
            if (ConnectionFaulted)
            {
                strerrmsg = commerr;
                return false;
            }
            else
            {

                ConnectionFaulted = false;

                try
                {
                    bool success = false;

                    if (objclidef is DbCapRemote.ClientInteractiveDef)
                        success = ((DbCapRemote.ClientInteractiveDef)objclidef).DeleteDocuments(docids, strmsg, ref strerrmsg);
                    else
                        success = ((IWCFClient)objclidef).wcfDeleteDocuments(docids, strmsg, ref strerrmsg);

                    return success;

                }
                catch (System.Exception ex)
                {
                    ConnectionFaulted = true;
                    strerrmsg = Globals.FormattedErrorMessage(ex);
                    return false;
                }
            }
        }
		
				/// <summary>
				/// Puts docid in the given slot on hold with the message strmsg, through whichever
				/// transport objclidef uses.
				/// </summary>
				public static bool TryOnHoldDocumentSet(object objclidef,int docid,int slot,string strmsg,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).OnHoldDocumentSet(docid,slot,strmsg,ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfOnHoldDocumentSet(docid, slot, strmsg, ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
				
						        /// <summary>
						        /// On-hold variant with lockedoutdata. Only the WCF branch passes
						        /// the array: remoting calls the plain OnHoldDocumentSet, so there
						        /// lockedoutdata comes back unchanged.
						        /// </summary>
						        public static bool TryOnHoldDocumentSet(object objclidef, int docid, int slot, string strmsg, ref Array lockedoutdata, ref string strerrmsg)
        {
            if (ConnectionFaulted)
            {
                strerrmsg = commerr;
                return false;
            }
            else
            {

                ConnectionFaulted = false;

                try
                {
                    bool success = false;

                    if (objclidef is DbCapRemote.ClientInteractiveDef)
                        success = ((DbCapRemote.ClientInteractiveDef)objclidef).OnHoldDocumentSet(docid, slot, strmsg, ref strerrmsg);
                    else
                    {
                        string[] lockedoutdata_obj = (string[])(object)lockedoutdata;
                        success = ((IWCFClient)objclidef).wcfOnHoldDocumentSetEx(docid, slot, strmsg, ref lockedoutdata_obj, ref strerrmsg);
                        lockedoutdata = lockedoutdata_obj;
                    }
                    return success;

                }
                catch (System.Exception ex)
                {
                    ConnectionFaulted = true;
                    strerrmsg = Globals.FormattedErrorMessage(ex);
                    return false;
                }
            }
        }

		/// <summary>
		/// Batch on-hold: every listed entry gets the same message strmsg in one remote call.
		/// </summary>
		public static bool TryOnHoldDocumentsSet(object objclidef, System.Collections.Generic.List<String[]> docids, string strmsg, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).OnHoldDocumentsSet(docids,strmsg,ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfOnHoldDocumentsSet(docids,strmsg,ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
		
		 /// <summary>
		 /// Sets the listed entries to newstate in one remote call. newstate is forwarded as a raw
		 /// int with no range check here.
		 /// </summary>
		 public static bool TryChangeDocumentState(object objclidef, System.Collections.Generic.List<String[]> docids, int newstate, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).ChangeDocumentState(docids,newstate,ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfChangeDocumentState(docids,newstate,ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
		
		/// <summary>
		/// Returns the remote int, with the reject text in strmsg. The value -2 stands for a
		/// refused or failed call; any other value, negative ones included, comes from
		/// GetRejectMessage itself.
		/// </summary>
		public static int TryGetRejectMessage(object objclidef,int docid,ref string strmsg, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return -2;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   int success=0;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).GetRejectMessage(docid,ref strmsg, ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfGetRejectMessage(docid,ref strmsg, ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return -2;
            }
     }
    }
		
  	  /// <summary>
  	  /// Lists locked queue slots into the caller's slots list. The wrapper's name differs from the
  	  /// remote members, which are GetLockedQueueEntrySlots and wcfGetLockedQueueEntrySlots.
  	  /// </summary>
  	  public static bool TryGetLockedQueueSlots(object objclidef, ref System.Collections.Generic.List<string> slots, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).GetLockedQueueEntrySlots(ref slots, ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfGetLockedQueueEntrySlots(ref slots, ref strerrmsg);
			 
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
				
						/// <summary>
						/// Reads the queue as parallel arrays: document ids, states, on-hold flags
						/// and messages, page counts, data states and messages, scan dates, primary
						/// and secondary template ids and texts, template types and display names,
						/// and documents. It returns the remote int, or -1 when refused or failed.
						/// Remoting fills the caller's Array references directly; WCF fills typed
						/// locals that are copied out only when the result is positive.
						/// </summary>
						public static int TrySQLGetQueue2(object objclidef,ref int dbcstate, ref bool rejected, ref Array docids,ref Array dbcstates,
				                                      ref Array onholds, ref Array onholdmsgs, ref Array pagecounts, ref Array datastates,
			                                          ref Array datastatemsgs, ref Array datesscanned, 
			                                          ref Array primarytplids,ref Array primarytpltexts,ref Array secondarytplids,ref Array secondarytpltexts, 
			                                          ref Array templatetypes, ref Array templatetypedisplays, ref Array docs, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return -1;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   int success=0;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).SQLGetQueue2(ref dbcstate, ref rejected, ref docids,ref dbcstates,ref onholds,ref onholdmsgs,ref pagecounts,
				                     ref datastates,ref datastatemsgs,ref datesscanned,ref primarytplids, ref primarytpltexts, ref secondarytplids,ref secondarytpltexts, 
			                         ref templatetypes, ref templatetypedisplays, ref docs,ref strerrmsg);
			   else
			   {
			       // The typed locals start as null, so anything the WCF call does not set stays
			       // null rather than carrying stale data. dbcstate and rejected are plain values
			       // and go straight through by ref.
			       int[] docids_obj=null;
			       int[] dbcstates_obj=null;
			       bool[] onholds_obj=null;
			       string[] onholdmsgs_obj=null;
			       int[] pagecounts_obj=null;
			       int[] datastates_obj=null;
			       string[] datastatemsgs_obj=null;
			       string[] datesscanned_obj=null;
			       string[] docs_obj=null;
			       string[] primarytplids_obj=null;
			       string[] primarytpltexts_obj=null;
			       int[] secondarytplids_obj=null;
    			   string[] secondarytpltexts_obj=null;
			       int[] templatetypes_obj=null;
			       string[] templatetypedisplays_obj=null;

			       success=((IWCFClient)objclidef).wcfSQLGetQueue2(ref dbcstate, ref rejected, 
				                     ref docids_obj,ref dbcstates_obj,ref onholds_obj,
									 ref onholdmsgs_obj,ref pagecounts_obj,
				                     ref datastates_obj,ref datastatemsgs_obj,ref datesscanned_obj,
				                     ref primarytplids_obj,ref primarytpltexts_obj,
									 ref secondarytplids_obj,ref secondarytpltexts_obj, 
			                         ref templatetypes_obj, ref templatetypedisplays_obj, 
									 ref docs_obj,ref strerrmsg);

			       // Only a positive result replaces the caller's arrays. With 0 or a negative
			       // result they keep whatever the caller passed in, although dbcstate, rejected
			       // and strerrmsg may already have changed. For example, a result of 0 with
			       // dbcstate updated still leaves docids as it was.
			       if (success>0)
			       {
					    docids=docids_obj;
					    dbcstates=dbcstates_obj;
					    onholds=onholds_obj;
					    onholdmsgs=onholdmsgs_obj;
					    pagecounts=pagecounts_obj;
					    datastates=datastates_obj;
					    datastatemsgs=datastatemsgs_obj;
					    datesscanned=datesscanned_obj;
						primarytplids=primarytplids_obj;
						primarytpltexts=primarytpltexts_obj;
						secondarytplids=secondarytplids_obj;
						secondarytpltexts=secondarytpltexts_obj;
						templatetypes=templatetypes_obj;
						templatetypedisplays=templatetypedisplays_obj;
					    docs=docs_obj;
			       }
			   }

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return -1;
            }
     }
    }

		/// <summary>
		/// Narrower queue read without the template columns. Same rules: -1 for refused or failed.
		/// Remoting writes the Array references directly, and WCF's typed results reach them only
		/// when the result is above zero.
		/// </summary>
		public static int TrySQLGetQueue(object objclidef,ref int dbcstate,ref bool rejected, ref Array docids,ref Array dbcstates,
				                                      ref Array onholds, ref Array onholdmsgs, ref Array pagecounts, ref Array datastates,
			                                          ref Array datastatemsgs, ref Array datesscanned,ref Array docs, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return -1;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   int success=0;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).SQLGetQueue(ref dbcstate, ref rejected, ref docids,ref dbcstates,ref onholds,ref onholdmsgs,ref pagecounts,
				                     ref datastates,ref datastatemsgs,ref datesscanned,ref docs,ref strerrmsg);
			   else
			   {
			       // Fresh null locals for each WCF out column; the caller's Array values are not
			       // sent to the WCF side at all.
			       int[] docids_obj=null;
			       int[] dbcstates_obj=null;
			       bool[] onholds_obj=null;
			       string[] onholdmsgs_obj=null;
			       int[] pagecounts_obj=null;
			       int[] datastates_obj=null;
			       string[] datastatemsgs_obj=null;
			       string[] datesscanned_obj=null;
			       string[] docs_obj=null;

			       success=((IWCFClient)objclidef).wcfSQLGetQueue(ref dbcstate, ref rejected, 
				                     ref docids_obj,ref dbcstates_obj,ref onholds_obj,
									 ref onholdmsgs_obj,ref pagecounts_obj,
				                     ref datastates_obj,ref datastatemsgs_obj,ref datesscanned_obj,
									 ref docs_obj,ref strerrmsg);

			       // Copy-back is all or nothing: either all nine arrays are replaced or none is.
			       if (success>0)
			       {
					    docids=docids_obj;
					    dbcstates=dbcstates_obj;
					    onholds=onholds_obj;
					    onholdmsgs=onholdmsgs_obj;
					    pagecounts=pagecounts_obj;
					    datastates=datastates_obj;
					    datastatemsgs=datastatemsgs_obj;
					    datesscanned=datesscanned_obj;
					    docs=docs_obj;
			       }
			   }

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return -1;
            }
     }
    }
				
		/// <summary>
		/// Fetches queue, document and profile lists as untyped Arrays. For WCF the three string[]
		/// results are assigned only when the call returns true, so after a false result the
		/// caller's arrays are as passed in.
		/// </summary>
		public static bool TryGetQueue(object objclidef,ref Array queue,ref Array documents, ref Array profiles, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).GetQueue(ref queue,ref documents, ref profiles, ref strerrmsg);
			   else
			   {
			       string[] queue_obj=null;
			       string[] documents_obj = null;
			       string[] profiles_obj = null;

			       success=((IWCFClient)objclidef).wcfGetQueue(ref queue_obj,ref documents_obj,ref profiles_obj, ref strerrmsg);

			       if (success)
			       {
					    queue=queue_obj;
						documents=documents_obj;
						profiles=profiles_obj;
			       }
			   }
			
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
		
				/// <summary>
				/// Remoting-only overload that returns List&lt;string[]&gt; values and skips type
				/// dispatch. A null clidef throws NullReferenceException inside the try, which is
				/// then recorded as a connection fault.
				/// </summary>
				public static bool TryGetQueue(DbCapRemote.ClientInteractiveDef clidef,ref System.Collections.Generic.List<string[]> queue,ref System.Collections.Generic.List<string[]> documents, 
				                               ref System.Collections.Generic.List<string[]> profiles, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   return clidef.GetQueue(ref queue,ref documents, ref profiles, ref strerrmsg);

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }

				/// <summary>
				/// Passes the user name, server, port, sid, version and length to the logon-token
				/// member of either transport. The permission value comes back in perms, and the
				/// remote boolean is returned.
				/// </summary>
				public static bool TrySetLogonToken(object objclidef, string strusername, string dbliservername, string dbliserverport,
				                                    string sid, int version, int length, ref int perms, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   Globals.LogClientDebugMessage("ClientIf.TrySetLogonToken");

			   bool success=false;

			   // Both transports receive the same eight arguments in the same order; only the
			   // member name differs.
			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).DbLISetLogonToken(strusername,dbliservername, dbliserverport,sid,version,length,ref perms,ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfDbLISetLogonToken(strusername,dbliservername, dbliserverport,sid,version,length,ref perms,ref strerrmsg);

			   Globals.LogClientDebugMessage("ClientIf.TrySetLogonToken completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
				
						/// <summary>
						/// WCF-only logon-token call that returns an AccessLevel instead of an int
						/// permission. A remoting object gets false and "Function unsupported by
						/// remoting" without the fault flag being set, so that refusal does not
						/// block later calls.
						/// </summary>
						public static bool TrySetLogonTokenSystemMaintenance(object objclidef, string strusername, string dbliservername, string dbliserverport,
				                                    string sid, int version, int length, ref AccessLevel accesslevel,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   Globals.LogClientDebugMessage("ClientIf.TrySetLogonTokenSystemMaintenance");

			   bool success=false;

			   // Returning from inside the try skips the completion trace. No exception is
			   // involved, so ConnectionFaulted stays false.
			   if (objclidef is DbCapRemote.ClientInteractiveDef)
				   {
				    strerrmsg="Function unsupported by remoting";
					return false;
					}
			   else
			       success=((IWCFClient)objclidef).wcfDbLISetLogonTokenSystemMaintenance(strusername,dbliservername, dbliserverport,sid,version,length,ref accesslevel,ref strerrmsg);

			   Globals.LogClientDebugMessage("ClientIf.TrySetLogonTokenSystemMaintenance completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
				
						/// <summary>
						/// Same WCF-only shape as TrySetLogonTokenSystemMaintenance but calls
						/// wcfDbLISetLogonTokenEx. Remoting objects are refused without faulting
						/// the channel.
						/// </summary>
						public static bool TrySetLogonTokenEx(object objclidef, string strusername, string dbliservername, string dbliserverport,
				                                    string sid, int version, int length, ref AccessLevel accesslevel,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   Globals.LogClientDebugMessage("ClientIf.TrySetLogonTokenEx");

			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
				   {
				    strerrmsg="Function unsupported by remoting";
					return false;
					}
			   else
			       success=((IWCFClient)objclidef).wcfDbLISetLogonTokenEx(strusername,dbliservername, dbliserverport,sid,version,length,ref accesslevel,ref strerrmsg);

			   Globals.LogClientDebugMessage("ClientIf.TrySetLogonTokenEx completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }			
				
		/// <summary>
		/// File-based logon. The return value is true whenever no exception occurred, and the
		/// remote int result is placed in sid. Callers must therefore judge the logon from sid and
		/// perms, not from the boolean.
		/// </summary>
		public static bool TryFileLogon(object objclidef, string username, string password, ref int sid, ref int perms, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;
			// Reset before the call, so that if the remote logon throws, sid reads 0 rather than
			// the caller's earlier value. The refused path returns before this line and leaves sid
			// untouched.
			sid=0;

			try
			{
			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       sid=((DbCapRemote.ClientInteractiveDef)objclidef).fileLogon(username, password, ref perms,ref strerrmsg);
			   else
			       sid=((IWCFClient)objclidef).wcfFileLogon(username, password,ref perms,ref strerrmsg);

			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }

		/// <summary>
		/// Loads file-based profile entries into the caller's list. The boolean is the remote
		/// result, and the list reference may be replaced by the back end.
		/// </summary>
		public static bool TryfileGetProfiles(object objclidef, ref System.Collections.Generic.List<string[]> profiles, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).fileGetProfiles(ref profiles,ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfFileGetProfiles(ref profiles,ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }

		 /// <summary>
		 /// Loads profile entries through the DbLI members. Debug entries bracket the call, so a
		 /// missing completion entry marks an exception.
		 /// </summary>
		 public static bool TryDbLIGetProfiles(object objclidef, ref System.Collections.Generic.List<string[]> profiles, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   Globals.LogClientDebugMessage("ClientIf.TryDbLIGetProfiles");
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).DbLIGetProfiles(ref profiles, ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfDbLIGetProfiles(ref profiles, ref strerrmsg);

			   Globals.LogClientDebugMessage("ClientIf.TryDbLIGetProfiles completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
		
		/// <summary>
		/// Selects a file-based profile. name is ref, so the back end can return a different or
		/// normalised name in it.
		/// </summary>
		public static bool TryfileSelectProfile(object objclidef, ref string name, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).fileSelectProfile(ref name, ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfFileSelectProfile(ref name, ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }

		
		/// <summary>
		/// Profile selection that also returns the profile's fields in profiledata, which both
		/// transports may replace through the ref parameter.
		/// </summary>
		public static bool TryfileSelectProfile(object objclidef, ref string name, ref string [] profiledata, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).fileSelectProfile(ref name, ref profiledata, ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfFileSelectProfile(ref name,ref profiledata, ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
	
			/// <summary>
			/// DbLI counterpart of TryfileSelectProfile; name can be changed by the remote side
			/// through the ref parameter.
			/// </summary>
			public static bool TryDbLISelectProfile(object objclidef, ref string name, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   Globals.LogClientDebugMessage("ClientIf.TryDbLISelectProfile");
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).DbLISelectProfile(ref name, ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfDbLISelectProfile(ref name, ref strerrmsg);

			   Globals.LogClientDebugMessage("ClientIf.TryDbLISelectProfile completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }

		
		/// <summary>
		/// DbLI selection returning profiledata as well. It writes the same trace text as the
		/// overload without profiledata, so trace entries do not tell the two apart.
		/// </summary>
		public static bool TryDbLISelectProfile(object objclidef, ref string name, ref string [] profiledata, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   Globals.LogClientDebugMessage("ClientIf.TryDbLISelectProfile");
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).DbLISelectProfile(ref name, ref profiledata, ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfDbLISelectProfile(ref name,ref profiledata, ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryDbLISelectProfile completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
		/// <summary>
		/// Selects a profile by exact name. The remote member returns an int, and only a value
		/// above zero counts as success. For example, a remote 0 or -3 both become false here, and
		/// strerrmsg is the only remaining hint of which it was.
		/// </summary>
		public static bool TryfileSelectProfileByName(object objclidef, string name, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   // Starts at 0 so that, if only a refusal path were taken, the comparison below
			   // would give false; each branch overwrites it.
			   int success=0;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).fileSelectProfileByName(name, ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfFileSelectProfileByName(name, ref strerrmsg);

			   return success>0;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
		
		
		/// <summary>
		/// Name-based selection that also fills profiledata. The same above-zero rule turns the
		/// remote int into the boolean.
		/// </summary>
		public static bool TryfileSelectProfileByName(object objclidef, string name, ref string[] profiledata, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   int success=0;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).fileSelectProfileByName(name, ref profiledata, ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfFileSelectProfileByName(name,ref profiledata, ref strerrmsg);

			   return success>0;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
			        /// <summary>
			        /// DbLI name-based selection; the remote int above zero means true, and
			        /// anything else means false.
			        /// </summary>
			        public static bool TryDbLISelectProfileByName(object objclidef, string name, ref string strerrmsg)
        {
            if (ConnectionFaulted)
            {
                strerrmsg = commerr;
                return false;
            }
            else
            {
                ConnectionFaulted = false;

                try
                {
                    Globals.LogClientDebugMessage("ClientIf.TryDbLISelectProfileByName");
                    int success = 0;

                    if (objclidef is DbCapRemote.ClientInteractiveDef)
                        success = ((DbCapRemote.ClientInteractiveDef)objclidef).DbLISelectProfileByName(name, ref strerrmsg);
                    else
                        success = ((IWCFClient)objclidef).wcfDbLISelectProfileByName(name, ref strerrmsg);

                    Globals.LogClientDebugMessage("ClientIf.TryDbLISelectProfileByName completed");
                    return success > 0;

                }
                catch (System.Exception ex)
                {
                    ConnectionFaulted = true;
                    strerrmsg = Globals.FormattedErrorMessage(ex);
                    return false;
                }
            }
        }
		
				        /// <summary>
				        /// DbLI name-based selection returning profiledata, with the same
				        /// int-to-boolean rule and the same trace text as the overload without
				        /// profiledata.
				        /// </summary>
				        public static bool TryDbLISelectProfileByName(object objclidef, string name, ref string[] profiledata, ref string strerrmsg)
        {
            if (ConnectionFaulted)
            {
                strerrmsg = commerr;
                return false;
            }
            else
            {
                ConnectionFaulted = false;

                try
                {
                    Globals.LogClientDebugMessage("ClientIf.TryDbLISelectProfileByName");
                    int success = 0;

                    if (objclidef is DbCapRemote.ClientInteractiveDef)
                        success = ((DbCapRemote.ClientInteractiveDef)objclidef).DbLISelectProfileByName(name, ref profiledata, ref strerrmsg);
                    else
                        success = ((IWCFClient)objclidef).wcfDbLISelectProfileByName(name, ref profiledata, ref strerrmsg);

                    Globals.LogClientDebugMessage("ClientIf.TryDbLISelectProfileByName completed");
                    return success > 0;

                }
                catch (System.Exception ex)
                {
                    ConnectionFaulted = true;
                    strerrmsg = Globals.FormattedErrorMessage(ex);
                    return false;
                }
            }
        }
		
		/// <summary>
		/// Runs licence validation and returns the remote int unchanged, or 0 when refused or
		/// failed. The licence number, company name and line-level flag come back through the ref
		/// parameters.
		/// </summary>
		public static int TryLicenceValidation(object objclidef, 
			                                   ref string licensenumber,
											   ref string companyname,
											   ref bool linelevelenabled,
			                                   ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return 0;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   Globals.LogClientDebugMessage("ClientIf.TryLicenceValidation");
			   // 0 is both the starting value and the failure value, so a remote result of 0 looks
			   // the same as a failure unless ConnectionFaulted or strerrmsg is checked.
			   int result=0;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       result=((DbCapRemote.ClientInteractiveDef)objclidef).LicenceValidation(
                                       ref licensenumber,
        	                           ref companyname,
				                       ref linelevelenabled,ref strerrmsg);
			   else
			       result=((IWCFClient)objclidef).wcfLicenceValidation(
                                       ref licensenumber,
        	                           ref companyname,
				                       ref linelevelenabled,ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryLicenceValidation completed");
			   return result;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return 0;
            }
     }
    }
		
		                /// <summary>
		                /// Second licence check that also reports pdfsupport. Return values follow
		                /// TryLicenceValidation: remote int on success, 0 when refused or on
		                /// exception.
		                /// </summary>
		                public static int TryLicenceValidation2(object objclidef,
            ref string licensenumber,
            ref string companyname,
            ref bool linelevelenabled,
            ref bool pdfsupport,
            ref string strerrmsg)
        {
            if (ConnectionFaulted)
            {
                strerrmsg = commerr;
                return 0;
            }
            else
            {

                ConnectionFaulted = false;

                try
                {
                    Globals.LogClientDebugMessage("ClientIf.TryLicenceValidation2");
                    int result = 0;

                    if (objclidef is DbCapRemote.ClientInteractiveDef)
                        result = ((DbCapRemote.ClientInteractiveDef)objclidef).LicenceValidation2(
                                        ref licensenumber,
                                        ref companyname,
                                        ref linelevelenabled,
                                        ref pdfsupport, ref strerrmsg);
                    else
                        result = ((IWCFClient)objclidef).wcfLicenceValidation2(
                                        ref licensenumber,
                                        ref companyname,
                                        ref linelevelenabled,
                                        ref pdfsupport, ref strerrmsg);

                    Globals.LogClientDebugMessage("ClientIf.TryLicenceValidation2 completed");
                    return result;

                }
                catch (System.Exception ex)
                {
                    ConnectionFaulted = true;
                    strerrmsg = Globals.FormattedErrorMessage(ex);
                    return 0;
                }
            }
        }
			
		
		                /// <summary>
		                /// Third licence check that adds ocrenabled. Both transports take the flags
		                /// in the order linelevelenabled, ocrenabled, pdfsupport, so a new flag
		                /// must be added in the same place on both calls.
		                /// </summary>
		                public static int TryLicenceValidation3(object objclidef,
            ref string licensenumber,
            ref string companyname,
            ref bool linelevelenabled,
			ref bool ocrenabled,
            ref bool pdfsupport,
            ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return 0;
		  }
          else
		  {

			ConnectionFaulted=false;

			try
			{
			   Globals.LogClientDebugMessage("ClientIf.TryLicenceValidation3");
			   int result=0;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       result=((DbCapRemote.ClientInteractiveDef)objclidef).LicenceValidation3(
                                       ref licensenumber,
        	                           ref companyname,
				                       ref linelevelenabled,ref ocrenabled, ref pdfsupport, ref strerrmsg);
			   else
			       result=((IWCFClient)objclidef).wcfLicenceValidation3(
                                       ref licensenumber,
        	                           ref companyname,
				                       ref linelevelenabled,ref ocrenabled, ref pdfsupport,ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryLicenceValidation3 completed");
			   return result;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return 0;
            }
     }
    }
					
        /// <summary>
        /// Pushes line-header property strings onto a document object. True means only that no
        /// exception occurred, because the document members called here return no result this
        /// method uses.
        /// </summary>
        public static bool TrySetLineHeadersProperties(object objdocdef, string[] lineheadersdata, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TrySetLineHeadersProperties");

			   if (objdocdef is DbCapRemote.DocumentDef)
			        ((DbCapRemote.DocumentDef)objdocdef).SetLineHeadersProperties(lineheadersdata);
			   else
			       ((wcfDocumentProxy)objdocdef).SetLineHeadersProperties(lineheadersdata);

               Globals.LogClientDebugMessage("ClientIf.TrySetLineHeadersProperties complete");
			   
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
				        /// <summary>
				        /// Sets the value of the tag at tagidx. There is no index check here, so an
				        /// out-of-range index shows up only as an exception, which faults the
				        /// channel.
				        /// </summary>
				        public static bool TrySetTagValue(object objdocdef, int tagidx, string strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TrySetTagValue");

			   if (objdocdef is DbCapRemote.DocumentDef)
			        ((DbCapRemote.DocumentDef)objdocdef).TagSetValue(tagidx,strvalue);
			   else
			       ((wcfDocumentProxy)objdocdef).TagSetValue(tagidx,strvalue);

               Globals.LogClientDebugMessage("ClientIf.TrySetTagValue completed");
			   
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
					/// <summary>
					/// Sets all tag values from strdata in one call. The array is passed as is,
					/// with no length or null check.
					/// </summary>
					public static bool TrySetTagsValues(object objdocdef, string[] strdata, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TrySetTagsValues");

			   if (objdocdef is DbCapRemote.DocumentDef)
			        ((DbCapRemote.DocumentDef)objdocdef).TagsSetValues(strdata);
			   else
			       ((wcfDocumentProxy)objdocdef).TagsSetValues(strdata);

               Globals.LogClientDebugMessage("ClientIf.TrySetTagsValues completed");
			   
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
				        /// <summary>
				        /// Fetches the file-dependency string through FileDependances or
				        /// wcfFileDependances. It returns null when refused or failed; on success
				        /// the remote string, which may also be null, is passed on.
				        /// </summary>
				        public static string TryGetFileDependancies(object objclidef, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return null;
		  }
          else
		  {
			ConnectionFaulted=false;
			// Declared outside the try; every exit assigns or returns a value, so this initial
			// null only matters for readability.
			string strval=null;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryGetFileDependancies");

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			        strval=((DbCapRemote.ClientInteractiveDef)objclidef).FileDependances(ref strerrmsg);
			   else
			       strval=((IWCFClient)objclidef).wcfFileDependances(ref strerrmsg);

			   Globals.LogClientDebugMessage("ClientIf.TryGetFileDependancies complete");
			   return strval;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return null;
            }

     }
    }

		
		/// <summary>
		/// Rolls back the template on a document object and returns the remote boolean, with the
		/// remote message left in strerrmsg.
		/// </summary>
		public static bool TryRollBackTemplate(object objdocdef, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryRollBackTemplate");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).RollBackTemplate(ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).RollBackTemplate(ref strerrmsg);

			   Globals.LogClientDebugMessage("ClientIf.TryRollBackTemplate complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

				/// <summary>
				/// Resets tag extractions on the document, through either transport, and returns
				/// the remote result.
				/// </summary>
				public static bool TryResetTagExtractions(object objdocdef, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryResetTagExtractions");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).ResetTagExtractions(ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).ResetTagExtractions(ref strerrmsg);

			   Globals.LogClientDebugMessage("ClientIf.TryResetTagExtractions complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
					/// <summary>
					/// Resets all extractions on the document; the remote boolean and message are
					/// returned as they are.
					/// </summary>
					public static bool TryResetExtractions(object objdocdef, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryResetExtractions");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).ResetExtractions(ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).ResetExtractions(ref strerrmsg);

			   Globals.LogClientDebugMessage("ClientIf.TryResetExtractions complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
					
					/// <summary>
					/// Resets only the line-level extractions, through the document object's
					/// ResetLineLevelExtractions member.
					/// </summary>
					public static bool TryResetLineLevelExtractions(object objdocdef, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryResetLineLevelExtractions");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).ResetLineLevelExtractions(ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).ResetLineLevelExtractions(ref strerrmsg);

			   Globals.LogClientDebugMessage("ClientIf.TryResetLineLevelExtractions complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
								/// <summary>
								/// Runs OCR processing on the document with the remote side's
								/// default behaviour. The overload below adds the bpresavetemplate
								/// switch.
								/// </summary>
								public static bool TryProcessOCRData(object objdocdef, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryProcessOCRData");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).ProcessOCRData(ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).ProcessOCRData(ref strerrmsg);

			   Globals.LogClientDebugMessage("ClientIf.TryProcessOCRData complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
					/// <summary>
					/// OCR processing that forwards bpresavetemplate to the remote member;
					/// otherwise it matches the one-argument overload, including the trace text.
					/// </summary>
					public static bool TryProcessOCRData(object objdocdef, bool bpresavetemplate, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryProcessOCRData");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).ProcessOCRData(bpresavetemplate, ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).ProcessOCRData(bpresavetemplate,ref strerrmsg);

			   Globals.LogClientDebugMessage("ClientIf.TryProcessOCRData complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

		/// <summary>
		/// Reads the extract type from a template object. Remoting reads a property, while WCF
		/// calls a method on wcfTemplateProxy. On success strerrmsg is cleared to an empty string.
		/// </summary>
		public static bool TryGetExtractType(object objtemplate, out int nvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			// An out parameter must be assigned on every path, so refusal and the exception path
			// both report 0. Callers must look at the return value, not at nvalue, to tell failure
			// from a real 0.
			nvalue=0;
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryGetExtractType");

			   if (objtemplate is DbCapRemote.TemplateDef)
			        nvalue=((DbCapRemote.TemplateDef)objtemplate).ExtractType;
			   else
			       nvalue=((wcfTemplateProxy)objtemplate).ExtractType();

			   Globals.LogClientDebugMessage("ClientIf.TryGetExtractType complete");
               strerrmsg="";
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				nvalue=0;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
				        /// <summary>
				        /// Returns the anchored table extract data at npos. On failure strvalue is
				        /// an empty array rather than null, so callers can read Length without a
				        /// null check; on success it is whatever the remote side returned.
				        /// </summary>
				        public static bool TryGetTableExtractData(object objdocdef, int npos, out string[] strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
			strvalue=new string[0];
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   if (objdocdef is DbCapRemote.DocumentDef)
			        strvalue=((DbCapRemote.DocumentDef)objdocdef).GetAnchoredTableExtractData(npos);
			   else
			       strvalue=((wcfDocumentProxy)objdocdef).GetAnchoredTableExtractData(npos);

               strerrmsg="";
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strvalue=new string[0];
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
			/// <summary>
			/// Reads the document's extended data strings. On success strerrmsg is cleared, and on
			/// refusal or exception strvalue is an empty array.
			/// </summary>
			public static bool TryGetDocumentDataEx(object objdocdef, out string[] strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strvalue=new string[0];
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryGetDocumentDataEx");
			   if (objdocdef is DbCapRemote.DocumentDef)
			        strvalue=((DbCapRemote.DocumentDef)objdocdef).GetDataEx();
			   else
			       strvalue=((wcfDocumentProxy)objdocdef).GetDataEx();

               Globals.LogClientDebugMessage("ClientIf.TryGetDocumentDataEx completed");
               strerrmsg="";
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strvalue=new string[0];
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

			        /// <summary>
			        /// Returns the data strings of the tag at tagidx. As with the other out-array
			        /// getters, failure yields an empty array and a message.
			        /// </summary>
			        public static bool TryGetTagData(object objdocdef, int tagidx, out string[] strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strvalue=new string[0];
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   if (objdocdef is DbCapRemote.DocumentDef)
			        strvalue=((DbCapRemote.DocumentDef)objdocdef).TagGetData(tagidx);
			   else
			        strvalue=((wcfDocumentProxy)objdocdef).TagGetData(tagidx);
                strerrmsg="";
                return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strvalue=new string[0];
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
		/// <summary>
		/// Returns the remote version number, or -1 when refused or on exception. A successful call
		/// also clears strerrmsg.
		/// </summary>
		public static int TryGetVersion(object objclidef,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
            strerrmsg=commerr;
            return -1;
		  }
          else
		  {
			// Declared before the try so the catch can set it to -1.
			int result;

			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("TryGetVersion");

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			        result=((DbCapRemote.ClientInteractiveDef)objclidef).GetVersion();
			   else
			       result=((IWCFClient)objclidef).wcfGetVersion();

               Globals.LogClientDebugMessage("TryGetVersion completed");
               strerrmsg="";
               return result;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				result=-1;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return result;
            }

     }
    }

	
		/// <summary>
		/// Initialises the engine with the DbLI environment, versions, local-path switch, server
		/// and port. usedbase comes back by ref, and the remote boolean is returned.
		/// </summary>
		public static bool TryEngineInitEx(object objclidef,string dblienvironment, int dbliversion, int cliversion,
			                             bool uselocalpath,string server, int port, ref bool usedbase, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryEngineInitEx");
              // The environment string is written into the debug trace, so whatever it holds shows
              // up there.
              Globals.LogClientDebugMessage("DbLogin environment:"+dblienvironment);
			  bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			        success=((DbCapRemote.ClientInteractiveDef)objclidef).EngineInitEx(dblienvironment,dbliversion,
				    	  cliversion,uselocalpath,server,port,ref usedbase,ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfEngineInitEx(dblienvironment,dbliversion,
				    	  cliversion,uselocalpath,server,port,ref usedbase, ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryEngineInitEx completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
		
		/// <summary>
		/// Engine start-up without the usedbase result. The WCF branch calls wcfEngineInit2, not
		/// wcfEngineInit, which the shorter overload below uses.
		/// </summary>
		public static bool TryEngineInit(object objclidef,string dblienvironment, int dbliversion, int cliversion,
			                             bool uselocalpath,string server, int port, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryEngineInit");
              Globals.LogClientDebugMessage("DbLogin environment:"+dblienvironment);
			  bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			        success=((DbCapRemote.ClientInteractiveDef)objclidef).EngineInit(dblienvironment,dbliversion,
				    	  cliversion,uselocalpath,server,port,ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfEngineInit2(dblienvironment,dbliversion,
				    	  cliversion,uselocalpath,server,port, ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryEngineInit completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
		
				/// <summary>
				/// Shorter engine start-up that sends only the client version, local-path switch,
				/// server and port. It maps to EngineInit and wcfEngineInit.
				/// </summary>
				public static bool TryEngineInit(object objclidef,int cliversion,
			                             bool uselocalpath,string server, int port, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryEngineInit");
			  bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			        success=((DbCapRemote.ClientInteractiveDef)objclidef).EngineInit(
				    	  cliversion,uselocalpath,server,port,ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfEngineInit(
				    	  cliversion,uselocalpath,server,port,ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryEngineInit completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
		
		/// <summary>
		/// Remoting-only start-up that takes a ClientInteractiveDef directly, with no type test. A
		/// null argument throws inside the try and faults the channel.
		/// </summary>
		public static bool TryEngineInit(DbCapRemote.ClientInteractiveDef objclidef,
			                             bool uselocalpath,string server, int port, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryEngineInit");
			  bool success=objclidef.EngineInit(
				    	  uselocalpath,server,port,ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryEngineInit completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
		
		 /// <summary>
		 /// Reads the document filter mark strings. An empty array stands for refusal or exception,
		 /// and a cleared strerrmsg for success.
		 /// </summary>
		 public static bool TryGetDocFilterMark(object objdocdef, out string[] strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strvalue=new string[0];
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
              ConnectionFaulted=false;

			try
			{
			   if (objdocdef is DbCapRemote.DocumentDef)
			        strvalue=((DbCapRemote.DocumentDef)objdocdef).GetDocumentFilterMark();
			   else
			       strvalue=((wcfDocumentProxy)objdocdef).GetDocumentFilterMark();

               strerrmsg="";
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strvalue=new string[0];
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
		
		
		/// <summary>
		/// Returns the line-item cell data. Both transports take column first, then row, matching
		/// this method's own parameter order.
		/// </summary>
		public static bool TryGetLineItemData(object objdocdef, int colidx, int rowidx, out string[] strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strvalue=new string[0];
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   if (objdocdef is DbCapRemote.DocumentDef)
			        strvalue=((DbCapRemote.DocumentDef)objdocdef).GetLineItemData(colidx, rowidx);
			   else
			        strvalue=((wcfDocumentProxy)objdocdef).GetLineItemData(colidx, rowidx);
               strerrmsg="";
                return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strvalue=new string[0];
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

		/// <summary>
		/// Lists the anchors available for the tag at tagidx, through TagGetAvailableAnchors on
		/// either transport.
		/// </summary>
		public static bool TryGetAnchors(object objdocdef, int tagidx, out string[] strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strvalue=new string[0];
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   if (objdocdef is DbCapRemote.DocumentDef)
			        strvalue=((DbCapRemote.DocumentDef)objdocdef).TagGetAvailableAnchors(tagidx);
			   else
			       strvalue=((wcfDocumentProxy)objdocdef).TagGetAvailableAnchors(tagidx);
			         
               strerrmsg="";
                return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strvalue=new string[0];
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
			/// <summary>
			/// Lists table anchors for a page, top or bottom as chosen by btop. The remote member
			/// receives strerrmsg by ref, but it is set to empty right afterwards, so any message
			/// written during a call that did not throw is dropped and true is returned.
			/// </summary>
			public static bool TryGetExtractTableAnchors(object objdocdef, int pageidx, bool btop, 
			                                             out string[] strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strvalue=new string[0];
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   if (objdocdef is DbCapRemote.DocumentDef)
			        strvalue=((DbCapRemote.DocumentDef)objdocdef).GetExtractTableAvailableAnchors(pageidx,btop,ref strerrmsg);
			   else
			       strvalue=((wcfDocumentProxy)objdocdef).GetExtractTableAvailableAnchors(pageidx,btop,ref strerrmsg);
			         
               strerrmsg="";
                return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strvalue=new string[0];
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

		/// <summary>
		/// Same as the btop overload but without the top/bottom choice. Debug entries bracket the
		/// call, and strerrmsg is again emptied after a call that did not throw.
		/// </summary>
		public static bool TryGetExtractTableAnchors(object objdocdef, int pageidx, 
			                                             out string[] strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strvalue=new string[0];
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryGetExtractTableAnchors");
              
			   if (objdocdef is DbCapRemote.DocumentDef)
			        strvalue=((DbCapRemote.DocumentDef)objdocdef).GetExtractTableAvailableAnchors(pageidx,ref strerrmsg);
			   else
			       strvalue=((wcfDocumentProxy)objdocdef).GetExtractTableAvailableAnchors(pageidx,ref strerrmsg);


               Globals.LogClientDebugMessage("ClientIf.TryGetExtractTableAnchors complete");
               strerrmsg="";
                return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strvalue=new string[0];
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
				/// <summary>
				/// Reads the document's main properties as strings. On success strerrmsg is
				/// cleared; on failure strvalue is an empty array.
				/// </summary>
				public static bool TryGetMainProperties(object objdocdef, out string[] strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strvalue=new string[0];
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   Globals.LogClientDebugMessage("ClientIf.TryGetMainProperties");
			   if (objdocdef is DbCapRemote.DocumentDef)
			       strvalue=((DbCapRemote.DocumentDef)objdocdef).GetMainProperties();
			   else
			       strvalue=((wcfDocumentProxy)objdocdef).GetMainProperties();
			      
               Globals.LogClientDebugMessage("ClientIf.TryGetMainProperties completed");
               strerrmsg="";
               return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strvalue=new string[0];
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
			/// <summary>
			/// Reads the line-level properties. The message the remote member may put in strerrmsg
			/// is replaced by an empty string whenever no exception occurs.
			/// </summary>
			public static bool TryGetLineLevelProperties(object objdocdef, out string[] strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strvalue=new string[0];
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   if (objdocdef is DbCapRemote.DocumentDef)
			       strvalue=((DbCapRemote.DocumentDef)objdocdef).GetLineLevelProperties(ref strerrmsg);
			   else
			       strvalue=((wcfDocumentProxy)objdocdef).GetLineLevelProperties(ref strerrmsg);
               strerrmsg="";
               return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strvalue=new string[0];
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
			/// <summary>
			/// Reads the table anchor data for a page and for the top or bottom anchor as chosen by
			/// btop. As with the other getters that take strerrmsg by ref, a remote message is
			/// overwritten on the success path.
			/// </summary>
			public static bool TryGetTableAnchor(object objdocdef, int pageidx, bool btop, 
			                                     out string[] strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strvalue=new string[0];
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   if (objdocdef is DbCapRemote.DocumentDef)
			        strvalue=((DbCapRemote.DocumentDef)objdocdef).GetTableAnchorData(pageidx, btop, ref strerrmsg);
			   else
			        strvalue=((wcfDocumentProxy)objdocdef).GetTableAnchorData(pageidx, btop, ref strerrmsg);
			   
               strerrmsg="";
                return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strvalue=new string[0];
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
			
				/// <summary>
				/// Reads the anchor data of the tag at tagidx through TagGetAnchorData.
				/// </summary>
				public static bool TryGetAnchor(object objdocdef, int tagidx, out string[] strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strvalue=new string[0];
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   if (objdocdef is DbCapRemote.DocumentDef)
			        strvalue=((DbCapRemote.DocumentDef)objdocdef).TagGetAnchorData(tagidx);
			   else
			       strvalue=((wcfDocumentProxy)objdocdef).TagGetAnchorData(tagidx);
			   
               strerrmsg="";
                return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strvalue=new string[0];
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

			
		        /// <summary>
		        /// Reads the document's primary data strings; failure gives an empty array and a
		        /// formatted message.
		        /// </summary>
		        public static bool TryGetPrimaryData(object objdocdef, out string[] strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strvalue=new string[0];
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   if (objdocdef is DbCapRemote.DocumentDef)
			        strvalue=((DbCapRemote.DocumentDef)objdocdef).GetPrimaryData();
			   else
			       strvalue=((wcfDocumentProxy)objdocdef).GetPrimaryData();
			   
               strerrmsg="";
                return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strvalue=new string[0];
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
				
				/// <summary>
				/// Reads the available date formats from the client object, not a document object,
				/// and follows the same empty-array-on-failure rule.
				/// </summary>
				public static bool TryGetDateFormats(object objclidef, out string[] strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strvalue=new string[0];
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			        strvalue=((DbCapRemote.ClientInteractiveDef)objclidef).GetDateFormats();
			   else
			       strvalue=((IWCFClient)objclidef).wcfGetDateFormats();
			   
               strerrmsg="";
                return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strvalue=new string[0];
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
				
		        /// <summary>
		        /// Reads the available numeric formats from the client object; otherwise it works
		        /// like TryGetDateFormats.
		        /// </summary>
		        public static bool TryGetNumericFormats(object objclidef, out string[] strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strvalue=new string[0];
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			        strvalue=((DbCapRemote.ClientInteractiveDef)objclidef).GetNumericFormats();
			   else
			       strvalue=((IWCFClient)objclidef).wcfGetNumericFormats();
			   
               strerrmsg="";
                return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strvalue=new string[0];
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
			        /// <summary>
			        /// Reads the document's secondary data strings, mirroring TryGetPrimaryData.
			        /// </summary>
			        public static bool TryGetSecondaryData(object objdocdef, out string[] strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strvalue=new string[0];
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   if (objdocdef is DbCapRemote.DocumentDef)
			        strvalue=((DbCapRemote.DocumentDef)objdocdef).GetSecondaryData();
			   else
			       strvalue=((wcfDocumentProxy)objdocdef).GetSecondaryData();
			   
               strerrmsg="";
                return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strvalue=new string[0];
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
			/// <summary>
			/// Applies an automatic template to the tag at tagidx with the int value given. The
			/// remote boolean and message are returned unchanged.
			/// </summary>
			public static bool TryApplyAutoTemplate(object objdocdef, int tagidx,
			                                        int value,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryApplyAutoTemplate");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).TagApplyAutoTemplate(tagidx,value,ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).TagApplyAutoTemplate(tagidx,value,ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryApplyAutoTemplate complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
		/// <summary>
		/// Deletes the extraction stored for the tag at tagidx and returns the remote result.
		/// </summary>
		public static bool TryDeleteExtraction(object objdocdef, int tagidx, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryDeleteExtraction");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).TagDeleteExtraction(tagidx,ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).TagDeleteExtraction(tagidx,ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryDeleteExtraction complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
			/// <summary>
			/// Attaches the named anchor to the tag at tagidx. No debug trace is written here,
			/// unlike the neighbouring anchor methods.
			/// </summary>
			public static bool TrySetAnchor(object objdocdef, int tagidx, string name, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).TagSetAnchor(tagidx,name,ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).TagSetAnchor(tagidx,name,ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
			/// <summary>
			/// Creates or updates the document filter mark on a page from a caption, a rectangle
			/// and an intercept rectangle, plus the inclusive and page-extract ints. lastsheetidx
			/// is ref and can be updated by the back end.
			/// </summary>
			public static bool TryUpdateDocumentFilterMark(object objdocdef, 
				       								       int pageidx,
			 						                       string caption,
					                                       int left, 
					                                       int top, 
					                                       int width, 
					                                       int height,
					                                       int iceptleft, 
					                                       int icepttop, 
					                                       int iceptwidth,
					                                       int iceptheight, 
					                                       int docinclusive, 
					                                       int pageextract,
					                                       ref int lastsheetidx,		 	
			                                               ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryUpdateDocumentFilterMark");
			  bool success=false;

			   // Both transports take the fourteen inputs in the same order. A new argument must
			   // be added in the same position on both calls.
			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).UpdateDocumentFilterMark(
							pageidx, caption, left, top, width, height,iceptleft, icepttop, iceptwidth, iceptheight,
							docinclusive,pageextract,ref lastsheetidx, ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).UpdateDocumentFilterMark(
							pageidx, caption, left, top, width, height,iceptleft, icepttop, iceptwidth, iceptheight,
							docinclusive,pageextract,ref lastsheetidx, ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryUpdateDocumentFilterMark complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
			/// <summary>
			/// Removes the document filter mark; lastsheetidx is ref, so the remote side can report
			/// a changed sheet index.
			/// </summary>
			public static bool TryDeleteDocumentFilterMark(object objdocdef, ref int lastsheetidx,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryDeleteDocumentFilterMark");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).DeleteDocumentFilterMark(ref lastsheetidx,ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).DeleteDocumentFilterMark(ref lastsheetidx,ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryDeleteDocumentFilterMark complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
					
						/// <summary>
						/// Creates a table anchor on a page, with btop choosing top or bottom, from
						/// a caption, a rectangle and an intercept rectangle. It returns the remote
						/// boolean.
						/// </summary>
						public static bool TryCreateTableAnchor(object objdocdef, 
				       								       int pageidx,
								                           bool btop,
			 						                       string caption,
					                                       int left, 
					                                       int top, 
					                                       int width, 
					                                       int height,
					                                       int iceptleft, 
					                                       int icepttop, 
					                                       int iceptwidth,
					                                       int iceptheight, 
					                                       ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryCreateTableAnchor");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).CreateTableAnchor(
							pageidx,btop, caption, left, top, width, height,iceptleft, icepttop, iceptwidth, iceptheight,
							ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).CreateTableAnchor(
							pageidx,btop, caption, left, top, width, height,iceptleft, icepttop, iceptwidth, iceptheight,
							ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryCreateTableAnchor complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
			
					/// <summary>
					/// Updates an existing table anchor with the same arguments as
					/// TryCreateTableAnchor; only the remote member differs.
					/// </summary>
					public static bool TryUpdateTableAnchor(object objdocdef, 
				       				 int pageidx,
								bool btop,
			 						string caption,
					                      int left, 
					                      int top, 
					                      int width, 
					                      int height,
					      int iceptleft, 
					      int icepttop, 
					      int iceptwidth,
					      int iceptheight, 
					      ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryUpdateTableAnchor");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).UpdateTableAnchor(
							pageidx,btop, caption, left, top, width, height,iceptleft, icepttop, iceptwidth, iceptheight,
							ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).UpdateTableAnchor(
							pageidx,btop, caption, left, top, width, height,iceptleft, icepttop, iceptwidth, iceptheight,
							ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryUpdateTableAnchor complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
				/// <summary>
				/// Assigns the named anchor as the top or bottom table anchor of a page and returns
				/// the remote result.
				/// </summary>
				public static bool TrySetTableAnchor(object objdocdef, 
					                           int pageidx,
			 						           bool btop,
			 						           string name,
					                           ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TrySetTableAnchor");
			   bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).SetTableAnchor(
							pageidx,btop, name, ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).SetTableAnchor(
							pageidx,btop, name, ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TrySetTableAnchor complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
				
			        /// <summary>
			        /// Creates an anchor for the tag at tagidx from a caption, a data location, a
			        /// rectangle and an intercept rectangle, through TagCreateAnchor on either
			        /// transport.
			        /// </summary>
			        public static bool TryCreateAnchor(object objdocdef, 
                                               int tagidx, 
										       string caption,
                                               int datalocation, 
                                               int left, 
                                               int top, 
                                               int width, 
                                               int height,
                                               int iceptleft, 
                                               int icepttop, 
                                               int iceptwidth,
                                               int iceptheight, 
                                               ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryCreateAnchor");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).TagCreateAnchor(
							tagidx,caption, datalocation, left, top, width, height,iceptleft, icepttop, iceptwidth, iceptheight,
							ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).TagCreateAnchor(
							tagidx,caption, datalocation, left, top, width, height,iceptleft, icepttop, iceptwidth, iceptheight,
							ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryCreateAnchor complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
			    /// <summary>
			    /// Updates the anchor of the tag at tagidx with the same argument list as
			    /// TryCreateAnchor.
			    /// </summary>
			    public static bool TryUpdateAnchor(object objdocdef, 
                       int tagidx, 
       				   string caption,
                       int datalocation, 
                       int left, 
                       int top, 
                       int width,
                       int height,
                       int iceptleft, 
                       int icepttop, 
                       int iceptwidth,
                       int iceptheight, 
                       ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryUpdateAnchor");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).TagUpdateAnchor(
							tagidx,caption, datalocation, left, top, width, height,iceptleft, icepttop, iceptwidth, iceptheight,
							ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).TagUpdateAnchor(
							tagidx,caption, datalocation, left, top, width, height,iceptleft, icepttop, iceptwidth, iceptheight,
							ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryUpdateAnchor complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
	/// <summary>
	/// Deletes the anchor of the tag at tagidx and returns the remote boolean.
	/// </summary>
	public static bool TryDeleteAnchor(object objdocdef, int tagidx, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryDeleteAnchor");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).TagDeleteAnchor(tagidx,ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).TagDeleteAnchor(tagidx,ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryDeleteAnchor complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
					/// <summary>
					/// Sets a pattern and pattern mode on the tag at tagidx. It returns the remote
					/// int, or -1 when refused or on exception, so a remote -1 cannot be told apart
					/// from a failure by value alone.
					/// </summary>
					public static int TrySetPattern(object objdocdef, int tagidx,
			                                        string pattern, int patternmode, ref string strerrmsg)
		{
			int result=0;
			
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return -1;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TrySetPattern");

			   if (objdocdef is DbCapRemote.DocumentDef)
			        result=((DbCapRemote.DocumentDef)objdocdef).TagSetPattern(tagidx,pattern, patternmode,ref strerrmsg);
			   else
			       result=((wcfDocumentProxy)objdocdef).TagSetPattern(tagidx,pattern, patternmode,ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TrySetPattern complete");
			   return result;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return -1;
            }

     }
    }
	
				        /// <summary>
				        /// Sets the data type of the tag at tagidx to ntype. True means only that
				        /// no exception occurred; ntype is not range-checked here.
				        /// </summary>
				        public static bool TrySetDataType(object objdocdef, int tagidx,int ntype,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TrySetDataType");

			   if (objdocdef is DbCapRemote.DocumentDef)
			        ((DbCapRemote.DocumentDef)objdocdef).TagSetDataType(tagidx,ntype);
			   else
			       ((wcfDocumentProxy)objdocdef).TagSetDataType(tagidx,ntype);

               Globals.LogClientDebugMessage("ClientIf.TrySetDataType complete");
			   
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
		// table anchors
		public static bool TryDeleteTableAnchor(object objdocdef, int pageidx, bool btop,ref string strerrmsg)
		{
		  // Deletes the top or bottom table anchor of a page. It returns true when nothing throws
		  // and ignores any result the remote member returns, though strerrmsg may still hold its
		  // message.
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryDeleteTableAnchor");

			   if (objdocdef is DbCapRemote.DocumentDef)
			        ((DbCapRemote.DocumentDef)objdocdef).DeleteTableAnchor(
							pageidx,btop,ref strerrmsg);
			   else
			       ((wcfDocumentProxy)objdocdef).DeleteTableAnchor(
							pageidx,btop, ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryDeleteTableAnchor complete");
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
		// table extraction boundaries
        public static bool TryDeleteTableExtractionBoundary(object objdocdef, int pageidx, ref string strerrmsg)
		{
		  // Deletes the table extraction boundary of a page. Like TryDeleteTableAnchor, true means
		  // only that no exception occurred.
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryDeleteTableExtractionBoundary");

			   if (objdocdef is DbCapRemote.DocumentDef)
			        ((DbCapRemote.DocumentDef)objdocdef).DeleteTableExtractionBoundary(
							pageidx,ref strerrmsg);
			   else
			       ((wcfDocumentProxy)objdocdef).DeleteTableExtractionBoundary(
							pageidx, ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryDeleteTableExtractionBoundary complete");
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
					/// <summary>
					/// Deletes one named column boundary on a page. It writes the same trace text
					/// as TryDeleteTableExtractionBoundary, so trace entries do not tell the two
					/// apart.
					/// </summary>
					public static bool TryDeleteTableExtractionBoundaryColumn(object objdocdef, int pageidx, 
					                                                          string name, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryDeleteTableExtractionBoundary");

			   if (objdocdef is DbCapRemote.DocumentDef)
			        ((DbCapRemote.DocumentDef)objdocdef).DeleteTableExtractionBoundaryColumn(
							pageidx,name,ref strerrmsg);
			   else
			       ((wcfDocumentProxy)objdocdef).DeleteTableExtractionBoundaryColumn(
							pageidx, name,ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryDeleteTableExtractionBoundary complete");
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
			/// <summary>
			/// Turns the remote boolean into three states: 1 when the back end accepts the new
			/// location, 0 when it declines, and -1 when the call is refused or throws. For
			/// example, a healthy channel whose SetTableExtractLocation returns false yields 0.
			/// </summary>
			public static int TrySetTableExtractLocation(object objdocdef,  
			      							     	   int pageidx, int newdatalocation, 
			      							     	   int newsheetidx, int newdataextract, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return -1;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TrySetTableExtractLocation");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).SetTableExtractLocation(pageidx, newdatalocation,
			                                                      newsheetidx, newdataextract, ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).SetTableExtractLocation(pageidx, newdatalocation,
			                                                     newsheetidx, newdataextract, ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TrySetTableExtractLocation complete");
			   if (!success)
			       return 0;
               else
			       return 1;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return -1;
            }

     }
    }
		
		        /// <summary>
		        /// Stores a page's table extraction boundary rectangle. It returns true whenever no
		        /// exception occurs.
		        /// </summary>
		        public static bool TrySaveTableExtractionBoundary(object objdocdef, int pageidx, 
			                                             int left, int top, 
			      							             int width, int height, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TrySaveTableExtractionBoundary");

			   if (objdocdef is DbCapRemote.DocumentDef)
			        ((DbCapRemote.DocumentDef)objdocdef).SaveTableExtractionBoundary(pageidx,left, top, width, height,ref strerrmsg);
			   else
			       ((wcfDocumentProxy)objdocdef).SaveTableExtractionBoundary(pageidx,left, top, width, height,ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TrySaveTableExtractionBoundary complete");
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		

		
				        /// <summary>
				        /// Stores one named column boundary at position npos; true means only that
				        /// no exception occurred.
				        /// </summary>
				        public static bool TrySaveTableExtractionColumnBoundary(object objdocdef, int npos, 
			                                             string name, int left, int top, 
			      							             int width, int height, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TrySaveTableExtractionColumnBoundary");

			   if (objdocdef is DbCapRemote.DocumentDef)
			        ((DbCapRemote.DocumentDef)objdocdef).SaveTableExtractionColumnBoundary(npos,name,left, top, width, height,ref strerrmsg);
			   else
			       ((wcfDocumentProxy)objdocdef).SaveTableExtractionColumnBoundary(npos,name,left, top, width, height,ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TrySaveTableExtractionColumnBoundary complete");
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
					/// <summary>
					/// Saves the main document switches ocrallpages, flattenduplex and linelevel,
					/// passed as ints, and returns the remote boolean.
					/// </summary>
					public static bool TrySaveMainProperties(object objdocdef, 
					                                   int ocrallpages,
					                                   int flattenduplex, 
					                                   int linelevel,
				                                       ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).SaveMainProperties(ocrallpages,flattenduplex,linelevel,ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).SaveMainProperties(ocrallpages,flattenduplex,linelevel, ref strerrmsg);
			   
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
							/// <summary>
							/// Saves the line-level settings: row partition mode, header and footer
							/// discard switches, two spacing limits, and the header, footer and
							/// rule condition lists. It returns true when no exception occurs.
							/// </summary>
							public static bool TrySaveLineLevelProperties(object objdocdef, int rowpartitionmode,int discardheader,int discardfooter,
				                                   string entityspacemax, string subrowspacemax,
                                                   System.Collections.Generic.List<String[]> headerconditions, System.Collections.Generic.List<String[]> footerconditions,
                                                   System.Collections.Generic.List<String[]> rules, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   if (objdocdef is DbCapRemote.DocumentDef)
			        ((DbCapRemote.DocumentDef)objdocdef).SaveLineLevelProperties(rowpartitionmode,discardheader,discardfooter,
	                            entityspacemax,subrowspacemax,headerconditions,footerconditions, rules, ref strerrmsg);
			   else
			       ((wcfDocumentProxy)objdocdef).SaveLineLevelProperties(rowpartitionmode,discardheader,discardfooter,
	                            entityspacemax,subrowspacemax, headerconditions,footerconditions,rules,ref strerrmsg);

			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

			        /// <summary>
			        /// Accepts the document. The wrapper takes nstatein before strrejectmsg, but
			        /// both remote Accept members take strrejectmsg first, so the order flips here.
			        /// It returns the remote int, or 0 when refused or failed.
			        /// </summary>
			        public static int TryAccept(object objdocdef, int nstatein, ref string strrejectmsg, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return 0;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryAccept");
			  int result=0;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        result=((DbCapRemote.DocumentDef)objdocdef).Accept(ref strrejectmsg,nstatein, ref strerrmsg);
			   else
			       result=((wcfDocumentProxy)objdocdef).Accept(ref strrejectmsg, nstatein, ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryAccept completed");
			   return result;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return 0;
            }

     }
    }

			    /// <summary>
			    /// Adds a tag extraction for fieldname at a data location and rectangle, and
			    /// returns the remote boolean.
			    /// </summary>
			    public static bool TryAddTagExtraction(object objdocdef, string fieldname, 
               int datalocation, 
               int left, int top, 
               int width, int height, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryAddTagExtraction");
              bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			         success=((DbCapRemote.DocumentDef)objdocdef).AddTagExtraction(fieldname, datalocation, left, top, width, height,ref strerrmsg);
			   else
			         success=((wcfDocumentProxy)objdocdef).AddTagExtraction(fieldname, datalocation, left, top, width, height,ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryAddTagExtraction complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

		        /// <summary>
		        /// Runs document validation through the document's Validate member. The wrapper's
		        /// name differs from the member it calls.
		        /// </summary>
		        public static bool TryCheck(object objdocdef, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryCheck");
			   bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).Validate(ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).Validate(ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryCheck completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

			/// <summary>
			/// Closes the open document through the client object rather than a document object,
			/// and returns the remote result.
			/// </summary>
			public static bool TryCloseDocument(object objclidef, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryCloseDocument");
			  bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			        success=((DbCapRemote.ClientInteractiveDef)objclidef).CloseDocument(ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfCloseDocument(ref strerrmsg);
			   
               Globals.LogClientDebugMessage("ClientIf.TryCloseDocument completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
			/// <summary>
			/// Deletes the open document through the document object and returns the remote
			/// boolean, with the status number and message in the ref parameters. Unlike every
			/// other method here, it does not refuse when ConnectionFaulted is set.
			/// </summary>
			public static bool TryDeleteDocument(object objdocdef, string strvalue, 
			                                     ref int ndeletestatus, ref string strdeletemsg, ref string strerrmsg)
		{
		  // Assigning false without checking clears a fault recorded by any earlier call. This
		  // method always contacts the back end, and if it completes, every other method accepts
		  // calls again.
		  ConnectionFaulted=false;
			
		  bool success=false;

			try
			{
			   Globals.LogClientDebugMessage("ClientIf.TryDeleteDocument");
			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).Delete(strvalue, ref ndeletestatus, ref strdeletemsg, ref strerrmsg);
			   else
			        success=((wcfDocumentProxy)objdocdef).Delete(strvalue, ref ndeletestatus, ref strdeletemsg, ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryDeleteDocument successfully completed");
		    return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
    }
	
			/// <summary>
			/// Extracts data from a rectangle at a data location. The intercept rectangle and the
			/// extracted value come back through ref parameters, and the remote boolean is
			/// returned.
			/// </summary>
			public static bool TryExtractGenericData(object objdocdef, int datalocation, 
			                                           int left, int top, int width, int height, 
			                                           ref int iceptleft, ref int icepttop, ref int iceptwidth, ref int iceptheight,
			                                           ref string value, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryExtractGenericData");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).ExtractGenericData(datalocation, 
			                                           left, top, width, height, 
			                                           ref iceptleft, ref icepttop, ref iceptwidth, ref iceptheight,
			                                           ref value, ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).ExtractGenericData(datalocation, 
			                                           left, top, width, height, 
			                                           ref iceptleft, ref icepttop, ref iceptwidth, ref iceptheight,
			                                           ref value, ref strerrmsg);
			   
               Globals.LogClientDebugMessage("ClientIf.TryExtractGenericData complate");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

	
			/// <summary>
			/// Runs line-level extraction on the document and returns the remote boolean.
			/// </summary>
			public static bool TryExtractLineLevelData(object objdocdef,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryExtractLineLevelData");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).ExtractLineLevelData(ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).ExtractLineLevelData(ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryExtractLineLevelData complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

		        /// <summary>
		        /// Extracts primary data from a rectangle at a data location into value. The
		        /// parameter is spelled dataloction, and it is passed as the remote member's first
		        /// argument.
		        /// </summary>
		        public static bool TryExtractPrimaryData(object objdocdef, int dataloction, 
               int left, int top, int width, int height,	ref string value, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryExtractPrimaryData");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).ExtractPrimaryData(dataloction,left, top, width, height,
			                                                      ref value, ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).ExtractPrimaryData(dataloction,left, top, width, height,
			                                                      ref value, ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryExtractPrimaryData complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
			/// <summary>
			/// Secondary-data counterpart of TryExtractPrimaryData, with the same arguments and
			/// return rules.
			/// </summary>
			public static bool TryExtractSecondaryData(object objdocdef, int dataloction, 
               int left, int top, int width, int height,	ref string value, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryExtractSecondaryData");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).ExtractSecondaryData(dataloction,left, top, width, height,
			                                                      ref value, ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).ExtractSecondaryData(dataloction,left, top, width, height,
			                                                      ref value, ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryExtractSecondaryData complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

			/// <summary>
			/// Extracts data for fieldname; validate and reset are forwarded as they are to both
			/// transports.
			/// </summary>
			public static bool TryExtractTagData(object objdocdef, 
			                                     string fieldname, bool validate, bool reset,
			                                     ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryExtractTagData");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).ExtractTagData(fieldname, validate,reset, ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).ExtractTagData(fieldname, validate,reset,ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryExtractTagData complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
		 /// <summary>
		 /// Extracts a rectangle's value into the named tag. The intercept rectangle and the value
		 /// come back through ref parameters.
		 /// </summary>
		 public static bool TryExtractToNonZonalTag(object objdocdef, string name, 
                    int datalocation, 
                    int left, int top, int width, int height,
                    ref int iceptleft, ref int icepttop, ref int iceptwidth, ref int iceptheight,
			        ref string value, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryExtractToNonZonalTag");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).ExtractToNonZonalTag(name, 
				              datalocation,
							  left, top, width, height,
                              ref iceptleft, ref icepttop, ref iceptwidth, ref iceptheight,
			                  ref value, ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).ExtractToNonZonalTag(name, 
				              datalocation,
							  left, top, width, height,
                              ref iceptleft, ref icepttop, ref iceptwidth, ref iceptheight,
			                  ref value, ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryExtractToNonZonalTag complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

			        /// <summary>
			        /// Fills seventeen parallel row and option lists from the document: names,
			        /// values, cell states and messages, entry types, row states, messages and
			        /// geometry, row indexes, option ranges, and option names and values. The
			        /// remote member reports no result, so success means only that no exception
			        /// occurred; strerrmsg is not touched then.
			        /// </summary>
			        public static bool TryGetLineData(object objdocdef, 
                      							ref System.Collections.Generic.List<String[]> rownames, ref System.Collections.Generic.List<String[]> rowvalues,
                      							ref System.Collections.Generic.List<int[]> rowcellstatus, ref System.Collections.Generic.List<String[]> rowcellstatusmessage,
                      							ref System.Collections.Generic.List<int[]> rowcelldataentrytype,
                      							ref System.Collections.Generic.List<int> rowstatus, 
                      							ref System.Collections.Generic.List<String> rowstatusmessage,
                      							ref System.Collections.Generic.List<int> rowlocation, 
                      							ref System.Collections.Generic.List<int> rowleft, ref System.Collections.Generic.List<int> rowtop, 
                      							ref System.Collections.Generic.List<int> rowwidth, ref System.Collections.Generic.List<int> rowheight, 
                      							ref System.Collections.Generic.List<int> rowindex,
                      							ref System.Collections.Generic.List<int[]> rowcelloptionsfrom,
                      							ref System.Collections.Generic.List<int[]> rowcelloptionsto,	
                      							ref System.Collections.Generic.List<String> optionnames, 
                      							ref System.Collections.Generic.List<String> optionvalues,
			                                    ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryGetLineData");
			   // Both transports receive the lists in the same order, so a new list must be added
			   // in the same position on each call.
			   if (objdocdef is DbCapRemote.DocumentDef)
			        ((DbCapRemote.DocumentDef)objdocdef).GetLineData(ref rownames,ref rowvalues,ref rowcellstatus, ref rowcellstatusmessage, 
				          ref rowcelldataentrytype, ref rowstatus, ref rowstatusmessage, ref rowlocation, ref rowleft, ref rowtop, 
				          ref rowwidth, ref rowheight, ref rowindex, ref rowcelloptionsfrom, ref rowcelloptionsto, 			    
				          ref optionnames, ref optionvalues);
			   else
			       ((wcfDocumentProxy)objdocdef).GetLineData(ref rownames,ref rowvalues,ref rowcellstatus, ref rowcellstatusmessage, 
				          ref rowcelldataentrytype, ref rowstatus, ref rowstatusmessage, ref rowlocation, ref rowleft, ref rowtop, 
				          ref rowwidth, ref rowheight, ref rowindex, ref rowcelloptionsfrom, ref rowcelloptionsto, ref optionnames,
				          ref optionvalues);

               Globals.LogClientDebugMessage("ClientIf.TryGetLineData completed");
     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

            // Reached only when the try finished; the catch has already returned false on an
            // exception.
            return true;
     }
    }
				
		 /// <summary>
		 /// Short form that fills only row names, values, cell states and row states. It returns
		 /// true unless the call is refused or throws.
		 /// </summary>
		 public static bool TryGetLineData(object objdocdef, 
                      							ref System.Collections.Generic.List<String[]> rownames, ref System.Collections.Generic.List<String[]> rowvalues,
                      							ref System.Collections.Generic.List<int[]> rowcellstatus,
                      							ref System.Collections.Generic.List<int> rowstatus, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryGetLineData");
			   if (objdocdef is DbCapRemote.DocumentDef)
			        ((DbCapRemote.DocumentDef)objdocdef).GetLineData(ref rownames,ref rowvalues,ref rowcellstatus, ref rowstatus);
			   else
			        ((wcfDocumentProxy)objdocdef).GetLineData(ref rownames,ref rowvalues,ref rowcellstatus, ref rowstatus);

               Globals.LogClientDebugMessage("ClientIf.TryGetLineData completed");
     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

            // As in the long overload, success here is just the absence of an exception.
            return true;
     }
    }

		        /// <summary>
		        /// Finds the line-data cell in the worst error, starting from rowidxin and
		        /// colidxin. The ref parameters are passed as out arguments, so the callee
		        /// overwrites rowidx, colidx, name and state and their incoming values have no
		        /// effect.
		        /// </summary>
		        public static bool TryGetNextMostLineDataError(object objdocdef, 
						              int rowidxin, int colidxin, ref int rowidx, ref int colidx, 
						              ref string name, ref int state, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryGetNextMostLineDataError");
			   // The out order is state, rowidx, colidx, name, which differs from this method's
			   // own parameter order.
			   if (objdocdef is DbCapRemote.DocumentDef)
			        ((DbCapRemote.DocumentDef)objdocdef).LineDataCellInMostError(rowidxin, colidxin, out state, out rowidx,out colidx, out name);
			   else
			        ((wcfDocumentProxy)objdocdef).LineDataCellInMostError(rowidxin, colidxin, out state, out rowidx,out colidx, out name);

               Globals.LogClientDebugMessage("ClientIf.TryGetNextMostLineDataError completed");
			   return true;
     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
		         /// <summary>
		         /// Same search without a start position; again the four ref parameters receive the
		         /// callee's out values.
		         /// </summary>
		         public static bool TryGetNextMostLineDataError(object objdocdef, 
						             ref int rowidx, ref int colidx, ref string name, ref int state,
						             ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryGetNextMostLineDataError");
			   if (objdocdef is DbCapRemote.DocumentDef)
			        ((DbCapRemote.DocumentDef)objdocdef).LineDataCellInMostError(out state, out rowidx,out colidx, out name);
			   else
			        ((wcfDocumentProxy)objdocdef).LineDataCellInMostError(out state, out rowidx,out colidx, out name);

               Globals.LogClientDebugMessage("ClientIf.TryGetNextMostLineDataError complete");
			   return true;
     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
		        /// <summary>
		        /// The tag index comes back as the return value of TagInMostError and is stored in
		        /// tagidx, while state and name are out arguments. The first argument is fixed at
		        /// false for both transports.
		        /// </summary>
		        public static bool TryGetNextMostTagError(object objdocdef,
			                                      ref int tagidx, ref string name, ref int state,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryGetNextMostTagError");
			   if (objdocdef is DbCapRemote.DocumentDef)
			        tagidx=((DbCapRemote.DocumentDef)objdocdef).TagInMostError(false,out state, out name);
			   else
			        tagidx=((wcfDocumentProxy)objdocdef).TagInMostError(false,out state, out name);

               Globals.LogClientDebugMessage("ClientIf.TryGetNextMostTagError completed");
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
			
			        /// <summary>
			        /// Reinstates the open document through the document object; the client-level
			        /// TryReinstateDocument methods work on a queue entry instead.
			        /// </summary>
			        public static bool TryReinstate(object objdocdef, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryReinstate");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).Reinstate(ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).Reinstate(ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryReinstate completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
			        /// <summary>
			        /// Puts the open document on hold with the message strvalue and returns the
			        /// remote result.
			        /// </summary>
			        public static bool TryOnHold(object objdocdef,string strvalue,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryOnHold");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).OnHold(strvalue, ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).OnHold(strvalue, ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryOnHold completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
		        /// <summary>
		        /// Opens document ndocid, returning profile name, page list, profile fields,
		        /// lockedoutdata and a reject message. It returns the remote boolean. The trace
		        /// text says TryOpenDocument, the same as the plain overload.
		        /// </summary>
		        public static bool TryOpenDocumentEx(object objclidef, int ndocid, ref string profilename,
                        ref System.Collections.Generic.List<String[]> arrpages, ref string[] profile,
                        string dbcstatesallowed, ref Array lockedoutdata, ref string strrejectmsg, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryOpenDocument");
			  bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).OpenDocumentEx(ndocid, ref profilename, ref arrpages, 
				              ref profile, dbcstatesallowed, ref lockedoutdata, ref strrejectmsg, ref strerrmsg);
			   else
			   {
			       // Unlike the other lockedoutdata methods, the WCF branch starts from null
			       // instead of the caller's array and assigns the result back unconditionally. So
			       // after a WCF call lockedoutdata holds only what the server returned, null
			       // included.
			       string[] lockedoutdata_obj=null;
			       success=((IWCFClient)objclidef).wcfOpenDocumentEx(ndocid, ref profilename, ref arrpages, 
				              ref profile, dbcstatesallowed, ref lockedoutdata_obj, ref strrejectmsg, ref strerrmsg);
			       lockedoutdata=lockedoutdata_obj;
			   }
                   Globals.LogClientDebugMessage("ClientIf.TryOpenDocument completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }
     }
    }
	
		        /// <summary>
		        /// Opens document ndocid without lockedoutdata. profilename, arrpages, profile and
		        /// strrejectmsg are ref, so the back end can replace each one.
		        /// </summary>
		        public static bool TryOpenDocument(object objclidef, int ndocid, 
			                                          ref string profilename,
			                                          ref System.Collections.Generic.List<String[]> arrpages, 
                                                      ref string[] profile,
			                                          string dbcstatesallowed, 
			                                          ref string strrejectmsg, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryOpenDocument");
			  bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).OpenDocument(ndocid, ref profilename, ref arrpages, 
				              ref profile, dbcstatesallowed, ref strrejectmsg, ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfOpenDocument(ndocid, ref profilename, ref arrpages, 
				              ref profile, dbcstatesallowed, ref strrejectmsg, ref strerrmsg);
                   Globals.LogClientDebugMessage("ClientIf.TryOpenDocument completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
	
			/// <summary>
			/// Opens the first available document matching nfilter and the allowed states. The
			/// chosen id is written to ndocid, and the remote int is returned, or -1 when refused
			/// or failed. bresetcache is forwarded unchanged.
			/// </summary>
			public static int TryOpenFirstAvailableDocument(object objclidef, 
			                                          ref int ndocid, 
			                                          ref System.Collections.Generic.List<String[]> arrpages, int nfilter,
                                                      ref string[] profile,
			                                          string dbcstatesallowed, ref string specifieddbcstate, bool bresetcache,
			                                          ref string strrejectmsg, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return -1;
		  }
          else
		  {
			ConnectionFaulted=false;
			// Assigned before the try but only read on the success path; the failure paths return
			// -1 directly.
			int result=0;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryOpenFirstAvailableDocument");
			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       result=((DbCapRemote.ClientInteractiveDef)objclidef).OpenFirstAvailableDocument(ref ndocid, 
				               ref arrpages, nfilter, ref profile,dbcstatesallowed, 
				               ref specifieddbcstate, bresetcache, ref strrejectmsg, ref strerrmsg);
			   else
			       result=((IWCFClient)objclidef).wcfOpenFirstAvailableDocument(ref ndocid, 
				               ref arrpages, nfilter, ref profile, 
				               dbcstatesallowed, 
				               ref specifieddbcstate, bresetcache, ref strrejectmsg, ref strerrmsg);
                   Globals.LogClientDebugMessage("ClientIf.TryOpenFirstAvailableDocument completed");
			   return result;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return -1;
            }

     }
    }
	
		        /// <summary>
		        /// Same as the nfilter overload but without the filter argument; it returns the
		        /// remote int, or -1 on refusal or exception.
		        /// </summary>
		        public static int TryOpenFirstAvailableDocument(object objclidef, 
			                                          ref int ndocid, 
			                                          ref System.Collections.Generic.List<String[]> arrpages,
                                                      ref string[] profile,
			                                          string dbcstatesallowed, ref string specifieddbcstate, bool bresetcache,
			                                          ref string strrejectmsg, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return -1;
		  }
          else
		  {
			ConnectionFaulted=false;
			int result=0;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryOpenFirstAvailableDocument");
			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       result=((DbCapRemote.ClientInteractiveDef)objclidef).OpenFirstAvailableDocument(ref ndocid, 
				               ref arrpages, ref profile,dbcstatesallowed, 
				               ref specifieddbcstate, bresetcache, ref strrejectmsg, ref strerrmsg);
			   else
			       result=((IWCFClient)objclidef).wcfOpenFirstAvailableDocument(ref ndocid, 
				               ref arrpages, ref profile, 
				               dbcstatesallowed, 
				               ref specifieddbcstate, bresetcache, ref strrejectmsg, ref strerrmsg);
                   Globals.LogClientDebugMessage("ClientIf.TryOpenFirstAvailableDocument completed");
			   return result;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return -1;
            }

     }
    }
		
				        /// <summary>
				        /// Reprocesses the document by calling RefreshOCR on either transport. The
				        /// wrapper's name differs from the member.
				        /// </summary>
				        public static bool TryReprocess(object objdocdef, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryReprocess");
			  bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).RefreshOCR(ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).RefreshOCR(ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryReprocess completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

			/// <summary>
			/// Switches dot-matrix handling on or off for the document according to benabled, and
			/// returns the remote boolean.
			/// </summary>
			public static bool TrySetDotMatrix(object objdocdef, bool benabled,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TrySetDotMatrix");
			   bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).SetDotMatrix(benabled,ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).SetDotMatrix(benabled,ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TrySetDotMatrix completed");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

		/// <summary>
		/// Sets the disambiguation flag through SetDisambiguateFlag and returns its result.
		/// </summary>
		public static bool TrySetDisambiguation(object objdocdef, bool benabled, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TrySetDisambiguation");
			   bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).SetDisambiguateFlag(benabled,ref strerrmsg);
			   else
			        success=((wcfDocumentProxy)objdocdef).SetDisambiguateFlag(benabled, ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TrySetDisambiguation complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

			/// <summary>
			/// Pushes edited line data back to the document through SetLineDataCOMSupport.
			/// bsyncdotnet and the row lists are forwarded as they are, and true means only that no
			/// exception occurred.
			/// </summary>
			public static bool TrySetRemoteLineData(object objdocdef, bool bsyncdotnet, 
                                                    System.Collections.Generic.List<String[]> rownames, System.Collections.Generic.List<String[]> rowvalues,
                                                    System.Collections.Generic.List<int[]> rowcellstatus, System.Collections.Generic.List<String[]> rowcellstatusmessage,
                                                    System.Collections.Generic.List<int> rowstatus, System.Collections.Generic.List<String> rowstatusmessage,
                      							    System.Collections.Generic.List<int> rowlocations, 
                      							    System.Collections.Generic.List<int> rowlefts, System.Collections.Generic.List<int> rowtops, 
                      							    System.Collections.Generic.List<int> rowwidths, 
                                                    System.Collections.Generic.List<int> rowheights, 
			                                        ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TrySetRemoteLineData");
			   if (objdocdef is DbCapRemote.DocumentDef)
			        ((DbCapRemote.DocumentDef)objdocdef).SetLineDataCOMSupport(bsyncdotnet, rownames, rowvalues, rowcellstatus, 
                     rowcellstatusmessage, rowstatus, rowstatusmessage, rowlocations, rowlefts, rowtops, rowwidths, rowheights);
			   else
			        ((wcfDocumentProxy)objdocdef).SetLineDataCOMSupport(bsyncdotnet, rownames, rowvalues, rowcellstatus, 
                     rowcellstatusmessage, rowstatus, rowstatusmessage, rowlocations, rowlefts, rowtops, rowwidths, rowheights);
               Globals.LogClientDebugMessage("ClientIf.TrySetRemoteLineData completed");
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
				
               /// <summary>
               /// Short form that pushes only row names and values, through the two-list
               /// SetLineDataCOMSupport overload.
               /// </summary>
               public static bool TrySetRemoteLineData(object objdocdef, 
                                                    System.Collections.Generic.List<String[]> rownames, System.Collections.Generic.List<String[]> rowvalues, 
			                                        ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TrySetRemoteLineData");
			   if (objdocdef is DbCapRemote.DocumentDef)
			        ((DbCapRemote.DocumentDef)objdocdef).SetLineDataCOMSupport(rownames, rowvalues);
			   else
			        ((wcfDocumentProxy)objdocdef).SetLineDataCOMSupport(rownames, rowvalues);

               Globals.LogClientDebugMessage("ClientIf.TrySetRemoteLineData completed");
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
				
		/// <summary>
		/// Sets the rotation value of the page at posidx and returns the remote boolean.
		/// </summary>
		public static bool TrySetRotation(object objdocdef, int posidx, int value,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TrySetRotation");
			   bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).SetRotation(posidx, value,ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).SetRotation(posidx, value,ref strerrmsg);
			   
               Globals.LogClientDebugMessage("ClientIf.TrySetRotation complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
				/// <summary>
				/// Stores user data on the document with no further arguments; the remote member
				/// decides what is stored.
				/// </summary>
				public static bool TrySetUserData(object objdocdef, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TrySetUserData");
			   bool success=false;

			   if (objdocdef is DbCapRemote.DocumentDef)
			        success=((DbCapRemote.DocumentDef)objdocdef).SetUserData(ref strerrmsg);
			   else
			       success=((wcfDocumentProxy)objdocdef).SetUserData(ref strerrmsg);
			   
               Globals.LogClientDebugMessage("ClientIf.TrySetUserData complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
				/// <summary>
				/// Resets failed queue entries and returns the refreshed queue, document and
				/// profile lists. On WCF the three arrays are assigned only when the call returns
				/// true.
				/// </summary>
				public static bool TryResetQueueFailedEntries(object objclidef, 
						                                      ref Array queue,
						                                      ref Array documents, ref Array profiles,
			                                                  ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).ResetQueueFailedEntries(ref queue, 
						      ref documents, ref profiles, ref strerrmsg);
			   else
			   {
			       string[] queue_obj=null;
			       string[] documents_obj=null;
			       string[] profiles_obj=null;

			       success=((IWCFClient)objclidef).wcfResetQueueFailedEntries(ref queue_obj,ref documents_obj, ref profiles_obj, ref strerrmsg);

			       if (success)
			       {
					    queue=queue_obj;
					    documents=documents_obj;
						profiles=profiles_obj;
			       }
			   }

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	
	
				        /// <summary>
				        /// Resets failed entries through the SQL path. No lists come back, only the
				        /// remote boolean and message.
				        /// </summary>
				        public static bool TrySQLResetFailedEntries(object objclidef, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).SQLResetFailedEntries(ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfSQLResetFailedEntries(ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

					/// <summary>
					/// Resets all queue entries with the same copy-back rule as
					/// TryResetQueueFailedEntries: typed WCF results reach the caller only on true.
					/// </summary>
					public static bool TryResetQueueAllEntries(object objclidef, 
						                                      ref Array queue,
						                                      ref Array documents, ref Array profiles,
			                                                  ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).ResetQueueAllEntries(ref queue, 
						      ref documents, ref profiles, ref strerrmsg);
			   else
			   {
			       string[] queue_obj=null;
			       string[] documents_obj=null;
			       string[] profiles_obj=null;

			       success=((IWCFClient)objclidef).wcfResetQueueAllEntries(ref queue_obj,ref documents_obj, ref profiles_obj, ref strerrmsg);

			       if (success)
			       {
					    queue=queue_obj;
					    documents=documents_obj;
						profiles=profiles_obj;
			       }
			   }

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
					
						
		/// <summary>
		/// Checks a pattern string remotely and gives 1 for valid, 0 for invalid, and -1 when
		/// refused or failed. For example, a remote false on a healthy channel yields 0.
		/// </summary>
		public static int TryPatternSpecificationValid(object objclidef, string pattern, ref string strerrmsg)
		{
			// valid starts false and result starts 0, so only a remote true raises the result to
			// 1.
			int result=0;
			bool valid=false;
		
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return -1;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryPatternSpecificationValid");

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			        valid=((DbCapRemote.ClientInteractiveDef)objclidef).PatternSpecificationValid(pattern);
			   else
			       valid=((IWCFClient)objclidef).wcfPatternSpecificationValid(pattern);

               Globals.LogClientDebugMessage("ClientIf.TryPatternSpecificationValid complete");
			   if (valid)
			       result=1;
			   return result;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return -1;
            }

     }
    }
	
			
				/// <summary>
				/// Deletes a stored template entry identified by user, profile, template type and
				/// primary and secondary ids. It gives 1 on remote success, 0 on remote failure,
				/// and -1 when refused or on exception.
				/// </summary>
				public static int TryTMDelete(object objclidef, string strusername,
			                string strprofile, string strtemplatetype, string strprimaryid, string strsecondaryid, ref string strerrmsg)
		{
			// Declared before the fault check but only read after the remote call.
			bool success=false;
		
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return -1;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			        success=((DbCapRemote.ClientInteractiveDef)objclidef).TMDelete(strusername, strprofile, strtemplatetype, 
					              strprimaryid,strsecondaryid,ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfTMDelete(strusername,strprofile, strtemplatetype, 
					              strprimaryid,strsecondaryid, ref strerrmsg);

			   if (!success)
			       return 0;
               else
			       return 1;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return -1;
            }

     }
    }
	
		        /// <summary>
		        /// Re-identifies and extracts docid, exchanging lockedoutdata. WCF receives the
		        /// caller's array typed as string[] and writes the result back whether or not
		        /// success is true.
		        /// </summary>
		        public static bool TryReidentifyAndExtractDocument(object objclidef, int docid, ref Array lockedoutdata,
			                                               ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).ReidentifyAndExtractDocument(docid,ref lockedoutdata,ref strerrmsg);
			   else
			   {
			       string[] locked_out=(string[])(object)lockedoutdata;
			       success=((IWCFClient)objclidef).wcfReidentifyAndExtractDocument(docid, ref locked_out,ref strerrmsg);
			       lockedoutdata=locked_out;
			   }

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

	  /// <summary>
	  /// Lists template detection types for strprofile into results through
	  /// GetTemplateDetectionTypes.
	  /// </summary>
	  public static bool TryGetDetectionTypes(object objclidef, 
                        string strprofile, ref System.Collections.Generic.List<string[]> results, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).GetTemplateDetectionTypes(
                 strprofile, ref results, ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfGetTemplateDetectionTypes(
                 strprofile, ref results, ref strerrmsg);

			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

		        /// <summary>
		        /// Searches stored templates for a profile and template type. The names, ops and
		        /// values lists are forwarded as given, alwaysretstruct is passed through, and
		        /// matches come back in results.
		        /// </summary>
		        public static bool TryTMSearch(object objclidef, string strprofile, string strtemplatetype,
                      	       System.Collections.Generic.List<string> names, 
                      		   System.Collections.Generic.List<string> ops,
                      		   System.Collections.Generic.List<string> values,
                      		   bool alwaysretstruct,
                      		   ref System.Collections.Generic.List<string[]> results, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
              Globals.LogClientDebugMessage("ClientIf.TryTMSearch");
			  bool success=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			       success=((DbCapRemote.ClientInteractiveDef)objclidef).TMSearch(strprofile, strtemplatetype,
                              names, ops, values, alwaysretstruct, ref results,ref strerrmsg);
			   else
			       success=((IWCFClient)objclidef).wcfTMSearch(strprofile,strtemplatetype,
                              names, ops, values, alwaysretstruct, ref results, ref strerrmsg);

               Globals.LogClientDebugMessage("ClientIf.TryTMSearch complete");
			   return success;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
		}

		/// <summary>
		/// WCF-only read of the access levels. accesslevels is set to an empty list first, so the
		/// out parameter is assigned on the refused and unsupported paths; the WCF call then
		/// replaces it.
		/// </summary>
		public static bool TryGetAccessLevels(object objclidef, out System.Collections.Generic.List<AccessLevel> accesslevels, ref string strerrmsg)
		{
		  // Assigned before the fault check so that every early return still leaves the caller
		  // with an empty list rather than an unassigned out value.
		  accesslevels=new System.Collections.Generic.List<AccessLevel>();

		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   		   bool result=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			   {
				    strerrmsg="Function unsupported by remoting";
					return false;
					}
			   else
			       result=((IWCFClient)objclidef).wcfGetAccessLevels(out accesslevels, ref strerrmsg);
			   			   
			   return result;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }	
    
		/// <summary>
		/// WCF-only save of the access levels; a remoting object gets false and the unsupported
		/// message without faulting the channel.
		/// </summary>
		public static bool TrySaveAccessLevels(object objclidef, System.Collections.Generic.List<AccessLevel> accesslevels, ref string strerrmsg)
		{
		  
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   		   bool result=false;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			   {
				    strerrmsg="Function unsupported by remoting";
					return false;
					}
			   else
			       result=((IWCFClient)objclidef).wcfSaveAccessLevels(accesslevels,ref strerrmsg);
			   			   
			   return result;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }	
    
		/// <summary>
		/// WCF-only profile update. It returns the remote int, or -1 for an unsupported remoting
		/// object, a refused call or an exception; only strerrmsg and ConnectionFaulted tell these
		/// apart.
		/// </summary>
		public static int TryUpdateProfile(object objclidef, Profile objprofile, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return -1;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   int nresult=0;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			   {
				    strerrmsg="Function unsupported by remoting";
					return -1;
					}
			   else
			       nresult=((IWCFClient)objclidef).wcfUpdateProfile(objprofile, ref strerrmsg);
			   			   
			   return nresult;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return -1;
            }

     }
    }	
    
		        /// <summary>
		        /// WCF-only call that adds table tags to the document strdocname under objprofile.
		        /// Return values follow TryUpdateProfile.
		        /// </summary>
		        public static int TryUpdateDocumentAddTableTags(object objclidef, Profile objprofile, string strdocname, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return -1;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   int nresult=0;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			   {
				    strerrmsg="Function unsupported by remoting";
					return -1;
					}
			   else
			       nresult=((IWCFClient)objclidef).wcfUpdateDocumentAddTableTags(objprofile, strdocname, ref strerrmsg);
			   			   
			   return nresult;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return -1;
            }

     }
    }	
		
		        /// <summary>
		        /// WCF-only: runs the SQL text sql remotely and fills ds by ref. It returns the
		        /// remote int, or -1 when unsupported, refused or failed.
		        /// </summary>
		        public static int TrySQLExecuteQueryData(object objclidef, string sql, ref DataSet ds, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return -1;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   int nresult=0;

			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			   {
				    strerrmsg="Function unsupported by remoting";
					return -1;
					}
			   else
			       nresult=((IWCFClient)objclidef).wcfSQLExecuteQueryData(sql, ref ds, ref strerrmsg);
			   			   
			   return nresult;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return -1;
            }

     }
    }	

		/// <summary>
		/// WCF-only call that sets the environment for username; true means only that no exception
		/// occurred.
		/// </summary>
		public static bool TrySetEnvironment(object objclidef, string username, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{
			   if (objclidef is DbCapRemote.ClientInteractiveDef)
			   {
				    strerrmsg="Function unsupported by remoting";
					return false;
					}
			   else
			       ((IWCFClient)objclidef).wcfSetEnvironment(username);
			   			   
			   return true;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }	
    	
				/// <summary>
				/// WCF-only bulk read of the profile manager's directories, command, profiles,
				/// detection types, candidates, script names and usedbase. Every out parameter is
				/// first given an empty value, so an unsupported, refused or failed call still
				/// leaves empty strings, empty lists, a new Candidates and usedbase false.
				/// </summary>
				public static int TryGetSupportDataForProfileMgr(object objclidef, 
			                                                 out string profilesdir, out string queuedir, out string templatedir,
			                                                 out string dbformdir, out string dbformcmd,  out string postcapturedir, 
			                                                 out System.Collections.Generic.List<Profile> profiles, out System.Collections.Generic.List<TemplateDetectTypes> templatedetections,
                                                             out Candidates candidaterefs,
                                                             out System.Collections.Generic.List<string> dbformsriptnames,
			                                                 out bool usedbase, ref string strerrmsg)
		{
		  profilesdir="";
		  queuedir="";
		  templatedir="";
		  dbformdir="";
		  dbformcmd="";
		  postcapturedir="";
		  profiles=new System.Collections.Generic.List<Profile>();
		  templatedetections=new System.Collections.Generic.List<TemplateDetectTypes>();
		  candidaterefs=new Candidates();
          dbformsriptnames=new System.Collections.Generic.List<string>();
		  usedbase=false;

		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return -1;
		  }
          else
		  {
			ConnectionFaulted=false;
			int result=0;

			try
			{

		       // The unsupported path returns -1 after the defaults above are set, so callers get
		       // empty values and no fault.
		       if (objclidef is DbCapRemote.ClientInteractiveDef)
			   {
				    strerrmsg="Function unsupported by remoting";
					return -1;
					}
			   else
			   {

			       // The WCF member receives every out parameter, so on success the defaults above
			       // are replaced by whatever it assigns.
			       result=((IWCFClient)objclidef).wcfGetSupportDataForProfileMgr(out profilesdir, out queuedir, out templatedir, 
			                        out dbformdir, out dbformcmd, out postcapturedir, 
			                        out profiles, out templatedetections, out candidaterefs, out dbformsriptnames,out usedbase, ref strerrmsg);
                }


			   return result;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return -1;
            }

     }
    }
			
				/// <summary>
				/// WCF-only read of profiles and template detection types. Both out lists start
				/// empty and are replaced only by a completed WCF call; the remote int is returned,
				/// or -1 on any failure.
				/// </summary>
				public static int TryGetProfiles(object objclidef,          
			                    out System.Collections.Generic.List<Profile> profiles, 
					 out System.Collections.Generic.List<TemplateDetectTypes> templatedetection, ref string strerrmsg)
		{
		  profiles=new System.Collections.Generic.List<Profile>();
		  templatedetection=new System.Collections.Generic.List<TemplateDetectTypes>();

		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return -1;
		  }
          else
		  {
			ConnectionFaulted=false;
			int result=0;

			try
			{

		       if (objclidef is DbCapRemote.ClientInteractiveDef)
			   {
				    strerrmsg="Function unsupported by remoting";
					return -1;
					}
			   else
			   {

			       result=((IWCFClient)objclidef).wcfGetProfiles(out profiles, out templatedetection, ref strerrmsg);
                }


			   return result;

     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return -1;
            }

     }
    }
		
				        /// <summary>
				        /// WCF-only profile save through wcfSaveProfile. The remote boolean is
				        /// returned straight from inside the try, and an exception still reaches
				        /// the catch.
				        /// </summary>
				        public static bool TrySaveProfile(object objclidef, Profile profile, TemplateDetectTypes templatedection,ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{

		       if (objclidef is DbCapRemote.ClientInteractiveDef)
			   {
				    strerrmsg="Function unsupported by remoting";
					return false;
					}
			   else
			   {

			       return ((IWCFClient)objclidef).wcfSaveProfile(profile, templatedection, ref strerrmsg);
     }


     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }

				        /// <summary>
				        /// Save variant that forwards bforcesavetplconfig and uses wcfSaveProfile2;
				        /// otherwise it matches the shorter overload.
				        /// </summary>
				        public static bool TrySaveProfile(object objclidef, Profile profile, TemplateDetectTypes templatedection, bool bforcesavetplconfig, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{

		       if (objclidef is DbCapRemote.ClientInteractiveDef)
			   {
				    strerrmsg="Function unsupported by remoting";
					return false;
					}
			   else
			   {

			       return ((IWCFClient)objclidef).wcfSaveProfile2(profile, templatedection, bforcesavetplconfig, ref strerrmsg);
     }


     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
		
		
		/// <summary>
		/// WCF-only profile delete. A remoting object gets false and the unsupported message with
		/// ConnectionFaulted left clear.
		/// </summary>
		public static bool TryDeleteProfile(object objclidef, Profile profile, ref string strerrmsg)
		{
		  if (ConnectionFaulted)
		  {
			strerrmsg=commerr;
            return false;
		  }
          else
		  {
			ConnectionFaulted=false;

			try
			{

		       if (objclidef is DbCapRemote.ClientInteractiveDef)
			   {
				    strerrmsg="Function unsupported by remoting";
					return false;
					}
			   else
			   {

			       return ((IWCFClient)objclidef).wcfDeleteProfile(profile, ref strerrmsg);
     }


     }
            catch (System.Exception ex)
            {
				ConnectionFaulted=true;
				strerrmsg=Globals.FormattedErrorMessage(ex);
                return false;
            }

     }
    }
	}
}
