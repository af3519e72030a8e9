/*
 * Handles WCF file uploads and downloads limited to a queue directory on the server. The
 * constructor reads that directory from the QueueDir registry setting, expanding environment
 * variables and trimming it, and falls back to QueueRemoteDir when the first directory does not
 * exist. Both operations build a path under it from caller data and check with IsInsideQueueDir
 * that the resolved full path stays beneath it. Failures are reported to the client as
 * FaultException<DbCapWCFException>.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.ServiceModel;
using DbCapCommon;
using QuaneRo;

namespace RalneMex
{
	public class WCFFileTransfer : IWCFFileTransfer
	{
		string m_queuedir = "";

        private void SetQueueDir()
		{
            #region V1B00026237_NT_BYTES
            m_queuedir = RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default", "QueueDir", "");
            m_queuedir = Environment.ExpandEnvironmentVariables(m_queuedir);
            m_queuedir = m_queuedir.Trim();
            if (!Directory.Exists(m_queuedir))
            {
                m_queuedir = RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default", "QueueRemoteDir", "");
                m_queuedir = Environment.ExpandEnvironmentVariables(m_queuedir);
                m_queuedir = m_queuedir.Trim();
            }
			#endregion
			Globals.AppendTrailingDirSeparators(ref m_queuedir);
		}

		public WCFFileTransfer()
		{
			SetQueueDir();
		}

		/// <summary>
		/// Resolves both paths with GetFullPath, which collapses .. segments, then compares
		/// prefixes ignoring case. The base gets a trailing separator so a sibling such as Queue2
		/// does not match Queue. An empty queue dir stands for the current directory, and any path
		/// error counts as outside.
		/// </summary>
		private bool IsInsideQueueDir(string path)
		{
			try
			{
				string strbase = Path.GetFullPath(string.IsNullOrEmpty(m_queuedir) ? "." : m_queuedir);
				if (!strbase.EndsWith(Path.DirectorySeparatorChar.ToString()))
					strbase += Path.DirectorySeparatorChar;
				string strfull = Path.GetFullPath(path);
				return strfull.StartsWith(strbase, StringComparison.OrdinalIgnoreCase);
			}
			catch (Exception)
			{
				return false;
			}
		}

		public void wcfPutFile(RemoteFileInfo info)
		{
			string strpath = "";
			strpath = m_queuedir + info.UserData;

			// Both the folder and the final file path are checked, so a UserData or FileName whose
			// .. segments leave the queue dir is rejected before any directory is created.
			if (!IsInsideQueueDir(strpath + "\\") || !IsInsideQueueDir(strpath + "\\" + info.FileName))
			{
				DbCapWCFException objfault =
					new DbCapWCFException("WCFFileTransfer.wcfPutFile.  Unable to upload file");

				throw new FaultException<DbCapWCFException>(objfault,
															 "Unable to access target folder on server");
			}

			if (!Directory.Exists(strpath))
			{
				try
				{
					Directory.CreateDirectory(strpath);
				}
				catch (Exception e)
				{
					DbCapWCFException objfault =
						new DbCapWCFException("WCFFileTransfer.wcfPutFile.  Unable to upload file");

					throw new FaultException<DbCapWCFException>(objfault,
																 "Unable to access target folder on server");
				}
			}

			string strdestpath = strpath + "\\" + info.FileName;

			try
			{
				// FileMode.Create overwrites an existing file of the same name, and any copy error
				// becomes a fault carrying the exception message.
				using (FileStream fs = new FileStream(strdestpath, FileMode.Create))
				{
					Globals.LogServerEvent("WCFFileTransfer.wcfPutFile. Upload start " + info.FileName + ", filesize " + info.Length,
										   true,
										   1);
					Globals.CopyTo(info.FileByteStream, fs);
				}
			}
			catch (Exception ex)
			{
				DbCapWCFException objfault =
					new DbCapWCFException("WCFFileTransfer.wcfPutFile. Unable to upload file");
				throw new FaultException<DbCapWCFException>(objfault,
															"Upload run-time error: " + ex.Message);
			}
		}

		public RemoteFileInfo wcfGetFile(DocumentImageRequest objrequest)
		{
			string strtransferpath = null;
			int npage = objrequest.PageIdx;
			RemoteFileInfo objinfo = new RemoteFileInfo();

			strtransferpath = m_queuedir + objrequest.DocIdx + "\\" + objrequest.FileName;

			if (!IsInsideQueueDir(strtransferpath) || !File.Exists(strtransferpath))
			{
				DbCapWCFException objfault =
						new DbCapWCFException("WCFFileTransfer.wcfGetFile. Unable to download image page");

				throw new FaultException<DbCapWCFException>(objfault,
															"File download failed unable to locate image on server");
			}


			// The stream is handed to WCF inside the returned message, so this method does not
			// dispose it. FileName is set to the full server path, not the name that was
			// requested.
			objinfo.FileByteStream = new FileStream(strtransferpath, FileMode.Open, FileAccess.Read);
			objinfo.FileName = strtransferpath;
			objinfo.Length = objinfo.FileByteStream.Length;

			Globals.LogServerEvent("WCFFileTransfer.wcfGetFile. Download start " + objinfo.FileName + ", filesize " + objinfo.Length,
										true,
										1);
			return objinfo;
		}
	}
}
