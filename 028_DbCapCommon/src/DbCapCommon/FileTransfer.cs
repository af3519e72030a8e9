/*
 * Moves page images and files between the client and a server session. Each call checks whether
 * the session object is an IWCFFileTransfer or an IWCFClient and invokes that interface's
 * wcfGetFile or wcfPutFile. A download builds a DocumentImageRequest from the document index, page
 * index and name, then streams the returned RemoteFileInfo's byte stream into a local file. An
 * upload wraps a source stream in a RemoteFileInfo whose UserData carries the document id as text.
 * Failures mostly come back as a false result with the text in the ref strerrmsg, except where
 * noted below.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO;


namespace DbCapCommon
{
	public class FileTransfer
	{
        #region Download files
        /// <summary>
        /// Any exception from the remote call is caught and its message stored in strerrmsg, so
        /// null means failure and the caller should read strerrmsg. A session of neither interface
        /// type throws InvalidCastException, which is caught the same way.
        /// </summary>
        static private RemoteFileInfo TryDownloadImage(object objsession, string docidx, int pageidx, string name, ref string strerrmsg)
        {
            DocumentImageRequest req = new DocumentImageRequest();
            req.PageIdx = pageidx;
            req.FileName = name;
            req.DocIdx = docidx;

            RemoteFileInfo result = null;

            try
            {
                // IWCFFileTransfer is tested first, so an object implementing both interfaces uses
                // that one.
                if (objsession is IWCFFileTransfer )
                {
                    result = ((IWCFFileTransfer)objsession).wcfGetFile(req);
                }
                else
                    result = ((IWCFClient)objsession).wcfGetFile(req);


                return result;
            }
            catch (Exception e)
            {
                strerrmsg = e.Message;
                return null;
            }
        }

        /// <summary>
        /// Returns false only when the remote fetch fails; errors opening or writing targetname are
        /// not caught here and reach the caller as exceptions.
        /// </summary>
        static public bool DownloadPage(object objsession, string docidx, int pageidx, string name, string targetname, ref string strerrmsg)
        {            
            Globals.LogClientDebugMessage("About to download file");            

            DocumentImageRequest req = new DocumentImageRequest();
            req.PageIdx = pageidx;

            RemoteFileInfo result = TryDownloadImage(objsession, docidx, pageidx, name, ref strerrmsg);
            if (result == null)
                return false;
				
			string name1 = targetname;
			// FileMode.Create creates the file or truncates an existing one, so a copy that throws
			// partway can leave a partial file at targetname.
			FileStream outFile = new FileStream(name1, FileMode.Create);

			try
			{          
				// The finally block disposes outFile whether or not the copy throws, releasing the
				// local file handle.
				Globals.CopyTo(result.FileByteStream, outFile);
			}
			finally
			{
			   if (outFile != null)
			   {
				   ((IDisposable)outFile).Dispose();

			   }
			} 

            Globals.LogClientDebugMessage("Successfully downloaded file");

            return true;
        }
        #endregion
        #region Upload files
        /// <summary>
        /// Copy the file name passed in to the server as 'targetref'.
        /// </summary>
        static public bool UploadFile(object session, int docid, string sourcename, string targetref, ref string strerrmsg)
        {
            Globals.LogClientDebugMessage("About to upload file");

            RemoteFileInfo req = new RemoteFileInfo();

            req.FileName = targetref; 

            // Checking first turns a missing source into a message rather than an exception; other
            // open or send failures land in the catch and get the "File upload failed, " prefix.
            if (!File.Exists(sourcename))
            {
                strerrmsg = "Cannot find source file " + sourcename;
                return false;
            }
            try
            {                
                string name = sourcename;
                // Opening can still fail if the file is removed or cannot be opened after the
                // existence check; that exception reaches the outer catch.
                Stream inputImage = new FileStream(name, System.IO.FileMode.Open);

                try
                {
                    req.FileByteStream = inputImage;
                    // Length is read up front and sent with the stream, so the stream must support
                    // seeking.
                    req.Length = inputImage.Length;
                    req.UserData = docid.ToString();
                    if (session is IWCFFileTransfer)
                        ((IWCFFileTransfer)session).wcfPutFile(req);
                    else
                        ((IWCFClient)session).wcfPutFile(req);

                    Globals.LogClientDebugMessage("Successfully uploaded file");

                    return true;
                }
                finally
                {

                    // The inner finally disposes the stream even when the put call throws, before
                    // the outer catch builds the message.
                    if (inputImage != null)
                    {
                        ((IDisposable)inputImage).Dispose();
                    }

                }
            }

            catch (Exception e)
            {
                strerrmsg = "File upload failed, " + e.Message; 

                return false;
            }
        }

        /// <summary>
        /// Uses the caller's stream as is: it is neither opened nor disposed here, so the caller
        /// keeps ownership and must close it. Reading Length needs a seekable stream, and a null fs
        /// throws inside the try and is reported through strerrmsg.
        /// </summary>
        static public bool UploadFile(object session, int docid, FileStream fs, string  targetref, ref string strerrmsg)
        {
            Globals.LogClientDebugMessage("About to upload file");

            RemoteFileInfo req = new RemoteFileInfo();

            req.FileName = targetref;

            try
            {
                Stream inputImage = fs;

                req.FileByteStream = inputImage;
                req.Length = inputImage.Length;
                req.UserData = docid.ToString();
                if (session is IWCFFileTransfer)
                    ((IWCFFileTransfer)session).wcfPutFile(req);
                else
                    ((IWCFClient)session).wcfPutFile(req);

                Globals.LogClientDebugMessage("Successfully uploaded file");

                return true;
            }

            catch (Exception e)
            {
                strerrmsg = "File upload failed, " + e.Message;

                return false;
            }
        }
        #endregion
	}

}
