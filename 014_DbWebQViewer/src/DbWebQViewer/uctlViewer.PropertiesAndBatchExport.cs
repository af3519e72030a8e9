/*
 * Holds the viewer control's public request settings and runs the batch export of several archived
 * documents by email, fax or print. ExportDocuments runs a fixed sequence: it checks the
 * parameters, rebuilds m_documents from the TagNames and TagValues strings, loads the ini
 * settings, unpacks each document, and then dispatches on the command value. Email and fax
 * download every page over HTTP into temp folders, using URLs built by joining the property
 * fields. They then hand the files to MAPI or to an external fax program and purge the temp
 * folders when the settings ask for it. Printing only queues page URLs on the shared print
 * handler, and the file also handles COM registration and load-time logging.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;
using System.Xml.XPath;
using System.Xml.Xsl;
using System.Reflection;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Net.Security;
using Microsoft.Win32;
using System.Runtime.InteropServices;
using DbImageViewer;
using DbArchiveLib;
using DbPrint;
using QuaneRo;
using V1DocumentList;

namespace DbWebQViewer
{
    public partial class uctlViewer : UserControl
    {
		private System.ComponentModel.IContainer components = null;
		private WebBrowser wbBlobDisplay1 = null;
		private RichTextBox rtxtBlobDisplay = null;
		private uctlImageViewer dbBlobDisplay1 = null;
		private uctlImageViewer dbBlobDisplay2 = null;
		private string m_dbwebqhosturl = null;
		private string m_dbwebqurl = null;
		private string m_dbqcmdname = null;
		private string m_dbqcmdviewvalue = null;
		private string m_dbqcmdsearchvalue = null;
		private string m_dbqcmdvalue = null;
		private string m_sidname = null;
		private string m_sidvalue = null;
		private string m_docidname = null;
		private string m_docidvalue = null;
		private string m_blobname = null;
		private string m_blobvalue = null;
		private string m_blobtypename = null;
		private string m_blobtypevalue = null;
		private string m_pageidxname = null;
		private string m_pageidxvalue = null;
		private string m_maxnumpages = null;
		private string m_maxnumsides = null;
		private string m_tagsfilename = null;
		private string m_permsfilename = null;
		private string m_clientconfigurl = null;
		private string m_javaout = null;
		private string m_linksfilename = null;
		private string m_mime = null;
		private string m_extn = null;
		private string m_execprops = null;
		private string m_tagnames = null;
		private string m_tagvalues = null;
		/// <summary>
		/// Read by the fax and email paths (OldFaxClient, DeletePostFax, EmailToPDF,
		/// DeletePostEmail), so LoadDbIniSettings must run before either of them.
		/// </summary>
		private DbIniSettings m_dbinisettings = new DbIniSettings();
		private Tags m_tags = new Tags();
		private Links m_links = new Links();
		private int m_perms = 0;
		private int m_printpos = 0;
		/// <summary>
		/// Filled only by AssembleSelectedDocuments, one entry per document index found in the tag
		/// values; every export method walks this list in order.
		/// </summary>
		private DListBase m_pages = new DListBase();
		private bool m_multipageimage = false;
		private System.Drawing.Drawing2D.InterpolationMode m_interpolationmode = System.Drawing.Drawing2D.InterpolationMode.High;
		private int m_pagepos = 0;
		private int m_numsides = 0;
		private int m_blobtype = 0;
		private System.Drawing.Printing.PrintDocument m_printdoc = new System.Drawing.Printing.PrintDocument();
		private System.Drawing.Printing.PageSettings m_pagesettings = new System.Drawing.Printing.PageSettings();
		private System.Drawing.Printing.PrinterSettings m_printersettings = new System.Drawing.Printing.PrinterSettings();
		private ImageProcessor m_emailattachments = new ImageProcessor();
		private ImageProcessor m_faxattachments = new ImageProcessor();
		private DocumentAnnotations m_annotations = new DocumentAnnotations();
		private bool m_annotationsdownloaded = false;
		private bool m_bloaded = false;
		private List<Document> m_documents = new List<Document>();
		/// <summary>
		/// Serves both as the PrintDialog's document and as the print queue; it gets its log file
		/// name in uctlViewer_Load.
		/// </summary>
		private DbPrintHandler m_printhandler = new DbPrintHandler();
		private int m_findtextindex = 0;
		private string m_findtext = null;
		private bool m_v1preservezoom = false;
		private bool m_v2preservezoom = false;

		/// <summary>
		/// The properties below are plain get/set pairs over the fields above; the export methods
		/// concatenate values such as the host URL, command name and SID name and value unchanged
		/// into their request URLs.
		/// </summary>
		public string Extn
		{
			get { return m_extn; }
			set { m_extn = value; }
		}

		public string ExecProps
		{
			get { return m_execprops; }
			set { m_execprops = value; }
		}

		public string LinksFileName
		{
			get { return m_linksfilename; }
			set { m_linksfilename = value; }
		}

		public string ClientConfigURL
		{
			get { return m_clientconfigurl; }
			set { m_clientconfigurl = value; }
		}

		public string JavaOut
		{
			get { return m_javaout; }
			set { m_javaout = value; }
		}

		public string DbWebQHostURL
		{
			get { return m_dbwebqhosturl; }
			set { m_dbwebqhosturl = value; }
		}

		public string DbWebQURL
		{
			get { return m_dbwebqurl; }
			set { m_dbwebqurl = value; }
		}

		public string DbQCmdName
		{
			get { return m_dbqcmdname; }
			set { m_dbqcmdname = value; }
		}

		public string DbQCmdViewValue
		{
			get { return m_dbqcmdviewvalue; }
			set { m_dbqcmdviewvalue = value; }
		}

		public string DbQCmdSearchValue
		{
			get { return m_dbqcmdsearchvalue; }
			set { m_dbqcmdsearchvalue = value; }
		}

		public string DbQCmdValue
		{
			get { return m_dbqcmdvalue; }
			set { m_dbqcmdvalue = value; }
		}

		public string SIDName
		{
			get { return m_sidname; }
			set { m_sidname = value; }
		}

		public string SIDValue
		{
			get { return m_sidvalue; }
			set { m_sidvalue = value; }
		}

		public string DocIdName
		{
			get { return m_docidname; }
			set { m_docidname = value; }
		}

		public string DocIdValue
		{
			get { return m_docidvalue; }
			set { m_docidvalue = value; }
		}

		public string BLOBName
		{
			get { return m_blobname; }
			set { m_blobname = value; }
		}

		public string BLOBValue
		{
			get { return m_blobvalue; }
			set { m_blobvalue = value; }
		}

		public string BLOBTypeName
		{
			get { return m_blobtypename; }
			set { m_blobtypename = value; }
		}

		public string BLOBTypeValue
		{
			get { return m_blobtypevalue; }
			set { m_blobtypevalue = value; }
		}

		public string PageIdxName
		{
			get { return m_pageidxname; }
			set { m_pageidxname = value; }
		}

		public string PageIdxValue
		{
			get { return m_pageidxvalue; }
			set { m_pageidxvalue = value; }
		}

		public string MaxNumPages
		{
			get { return m_maxnumpages; }
			set { m_maxnumpages = value; }
		}

		public string MaxNumSides
		{
			get { return m_maxnumsides; }
			set { m_maxnumsides = value; }
		}

		public string TagsFileName
		{
			get { return m_tagsfilename; }
			set { m_tagsfilename = value; }
		}

		public string PermsFileName
		{
			get { return m_permsfilename; }
			set { m_permsfilename = value; }
		}

		/// <summary>
		/// Expected as '&amp;'-separated "label=name" pairs; the position of each pair is the tag
		/// index that TagValues labels refer to.
		/// </summary>
		public string TagNames
		{
			get { return m_tagnames; }
			set { m_tagnames = value; }
		}

		/// <summary>
		/// Expected as '&amp;'-separated "D&lt;doc&gt;T&lt;tag&gt;=value" pairs, for example
		/// "D0T1=abc", which assigns value abc to tag 1 of document 0.
		/// </summary>
		public string TagValues
		{
			get { return m_tagvalues; }
			set { m_tagvalues = value; }
		}

		public uctlViewer()
		{
			InitializeComponent();
			// The callback is registered on the static ServicePointManager, so it applies to every
			// HTTPS request in the process, and it accepts a server certificate only when there
			// are no SSL policy errors.
			System.Net.ServicePointManager.ServerCertificateValidationCallback += new RemoteCertificateValidationCallback(delegate(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors) { return sslPolicyErrors == SslPolicyErrors.None; });
			// The toolbar and the annotations list start hidden; the Disposed handler checks
			// lvAnnotations.Visible to decide whether to save the splitter position.
			tbDisplay.Visible = false;
			// Mono leaves an auto-sized ToolStrip in a ToolStripPanel at its first width, so buttons shown later overflow.
			tbDisplay.LayoutCompleted += delegate { tbDisplay.Size = tbDisplay.PreferredSize; };
			lvAnnotations.Visible = false;
			this.Disposed += new EventHandler(uctlViewer_Disposed);
			// Keeps the left split panel at least 160 pixels wide however the splitter is dragged.
			splitContainer1.Panel1MinSize = 160;
		}

		private void uctlViewer_Disposed(object sender, EventArgs e)
		{
			// The splitter distance is written to HKCU only while the annotations list is showing,
			// so closing the control with the list hidden leaves the saved value as it was.
			if (lvAnnotations.Visible)
				RegEdit.SaveSetting($"HKEY_CURRENT_USER\\Software\\Version One\\DbWebQ\\MainForm", "Splitter1", splitContainer1.SplitterDistance);
		}

		private void OnDispose(object sender, EventArgs e)
		{
		}

		[ComRegisterFunction()]
		public static void RegisterClass(string key)
		{
			// Strip off HKEY_CLASSES_ROOT\ from the passed key as I don't need it
			StringBuilder sb = new StringBuilder(key);
			// For example, "HKEY_CLASSES_ROOT\CLSID\{guid}" becomes "CLSID\{guid}", which is the
			// form Registry.ClassesRoot.OpenSubKey expects.
			sb.Replace(@"HKEY_CLASSES_ROOT\", "");

			// Open the CLSID\{guid} key for write access
			RegistryKey k = Registry.ClassesRoot.OpenSubKey(sb.ToString(), true);

			// And create the 'Control' key - this allows it to show up in 
			// the ActiveX control container
			RegistryKey ctrl = k.CreateSubKey("Control");
			ctrl.Close();

			// Next create the CodeBase entry - needed if not string named and GACced.
			RegistryKey inprocServer32 = k.OpenSubKey("InprocServer32", true);
			// CodeBase points at the location this assembly was loaded from, so moving the DLL
			// after registration leaves the stored path stale.
			inprocServer32.SetValue("CodeBase", Assembly.GetExecutingAssembly().CodeBase);
			inprocServer32.Close();

			// Finally close the main key
			k.Close();
		}

		// This function is called to Unregister the control. When this 
		// happens, the function removes the subkeys added during 
		// registration.


		[ComUnregisterFunction()]
		public static void UnregisterClass(string key)
		{
			// Strip off HKEY_CLASSES_ROOT\ from the passed key as I don't need it
			StringBuilder sb = new StringBuilder(key);
			sb.Replace(@"HKEY_CLASSES_ROOT\", "");

			// Open HKCR\CLSID\{guid} for write access
			RegistryKey k = Registry.ClassesRoot.OpenSubKey(sb.ToString(), true);

			// Delete the 'Control' key, but don't throw an exception if it does not exist
			if (k == null)
			{
				// A missing class key ends unregistration here, before InprocServer32 is touched.
				return;
			}
			k.DeleteSubKey("Control", false);

			// Next open up InprocServer32
			RegistryKey inprocServer32 = k.OpenSubKey("InprocServer32", true);

			// And delete the CodeBase key, again not throwing if missing
			inprocServer32.DeleteSubKey("CodeBase", false);

			inprocServer32.Close();

		}

		private void uctlViewer_Load(object sender, EventArgs e)
		{
			Assembly objassembly = Assembly.GetExecutingAssembly();
			string strversion = objassembly.GetName().Version.ToString();
			LogMessage(String.Format("############# DbWebQ Viewer Activated {0} ############", strversion));
			// A log file name is always requested, but it is kept only if the debug registry value
			// is nonzero; otherwise the print handler gets null.
			string strlogfile = FileHandler.GetTempFileName("DbWebQ", ".log", "DbWebQ");
			if (strlogfile != null)
			{
				int idebug = RegEdit.GetSetting("HKEY_CURRENT_USER\\SOFTWARE\\Version One\\DbWebQ\\Settings", "debug", 0);
				if (idebug == 0)
					strlogfile = null;
			}
			m_printhandler.LogFileName = strlogfile;
			// LoadEvent runs before m_bloaded is set, so any code reached from it still sees the
			// control as not loaded.
			LoadEvent(sender, e);
			m_bloaded = true;
		}

		private void ExportDocuments()
		{
			string strerror = "";
			bool bstatus = false;

			// Each stage stops the whole export at the first failure; the first two show their own
			// warning here, while later stages report their errors themselves.
			bstatus = GetMultiExportingParameters(ref strerror);
			if (!bstatus)
			{
				MessageBox.Show(String.Format("{0}", strerror), "DbWebQ Client", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return;
			}

			bstatus = AssembleSelectedDocuments();
			if (!bstatus)
			{
				MessageBox.Show("Failed to parse document selection list from HTML, check logs.", "DbWebQ Client", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return;
			}

			// Settings are loaded after the selection is parsed and before unpacking, because the
			// unpack step and all three output methods may read m_dbinisettings.
			LoadDbIniSettings();

			bstatus = UnpackDocuments();
			if (!bstatus)
				return;
			LogDbIniSettings();
			// The comparison ignores case; MULTIEMAIL and MULTIFAX pick their paths and any other
			// command value falls through to printing.
			if (m_dbqcmdvalue.ToUpper() == "MULTIEMAIL")
				EmailDocuments();
			else if (m_dbqcmdvalue.ToUpper() == "MULTIFAX")
				FaxDocuments();
			else
				PrintDocuments();
		}

		/// <summary>
		/// Downloads every page of every selected document, joins the image pages, writes a request
		/// file listing all attachments and launches the configured fax executable. Type 3 blobs
		/// are fetched once as page 1 with a .txt extension into the shared FaxOut folder, while
		/// all other types are fetched side by side as .tif into a folder named after the blob. Any
		/// download or save error shows a warning and returns false, leaving files that were
		/// already written on disk.
		/// </summary>
		private bool FaxDocuments()
		{
			HttpWebResponse objresp = null;
			Stream objstream = null;
			StreamReader objsr = null;
			int iindex = 0;
			string strtype = "";
			string strurl = "";
			string strextn = ".tif";
			string strerror = "";
			ImageProcessor objimages = new ImageProcessor();
			ImageProcessor objotherformats = new ImageProcessor();

			foreach (Document objdoc in m_documents)
			{
				Document objtheother = objdoc;
				if (objtheother.BlobType == 3)
				{
					iindex = 0;
					strextn = ".txt";
					strtype = "GETBLOBCACHE";
					// Only PAGEIDX=1 is fetched for this blob type, with no USAGE parameter,
					// whatever the document's TotalSides.
					strurl = m_dbwebqhosturl + m_dbwebqurl + "?" + m_dbqcmdname + "=" + strtype + "&" + m_sidname + "=" + m_sidvalue + "&" + m_blobname + "=" + objtheother.BlobValue + "&" + m_blobtypename + "=" + objtheother.BlobType + "&PAGEIDX=" + (iindex + 1);
					LogMessage("Fax to: " + strurl);

					objresp = null;
					objstream = null;
					objsr = null;

					// Get the fax file and write to temp folder
					string strfile = FileHandler.GetTempFileName($"{objtheother.BlobValue}_{(iindex + 1).ToString()}", strextn, $"DbWebQ\\FaxOut");
					if (!DbHTTPOpenHttpRequest(strurl, ref objresp, ref objstream, ref objsr, ref strerror))
					{
						LogMessage(strerror);
						MessageBox.Show(strerror, "Fax", MessageBoxButtons.OK, MessageBoxIcon.Warning);
						return false;
					}

					try
					{
						objotherformats.SaveRawFile(objstream, strfile);
					}
					catch (Exception ex)
					{
						LogMessage(ex.ToString());
						MessageBox.Show(ex.ToString(), "Fax", MessageBoxButtons.OK, MessageBoxIcon.Warning);
						// The response is closed on this error path as well, before returning.
						DbHTTPCloseHttpRequest(ref objresp, ref objstream, ref objsr, ref strerror);
						return false;
					}
					DbHTTPCloseHttpRequest(ref objresp, ref objstream, ref objsr, ref strerror);
				}
				else
				{
					iindex = 0;
					// Side 1 is requested with GETBLOBCONVERT and later sides with GETBLOBCACHE,
					// all tagged USAGE=FAX; a document with TotalSides of 0 adds no files.
					for (; iindex < objtheother.TotalSides; iindex++)
					{
						strextn = ".tif";
						if (iindex == 0)
							strtype = "GETBLOBCONVERT";
						else
							strtype = "GETBLOBCACHE";
						strurl = m_dbwebqhosturl + m_dbwebqurl + "?" + m_dbqcmdname + "=" + strtype + "&" + m_sidname + "=" + m_sidvalue + "&" + m_blobname + "=" + objtheother.BlobValue + "&" + m_blobtypename + "=" + objtheother.BlobType + "&PAGEIDX=" + (iindex + 1) + "&USAGE=FAX";
						LogMessage("Fax to: " + strurl);

						// Need unique file
						string strfile = FileHandler.GetTempFileName($"{objtheother.BlobValue}_{(iindex + 1).ToString()}", strextn, $"DbWebQ\\{objtheother.BlobValue}");
						objresp = null;
						objstream = null;
						objsr = null;
						if (!DbHTTPOpenHttpRequest(strurl, ref objresp, ref objstream, ref objsr, ref strerror))
						{
							LogMessage(strerror);
							MessageBox.Show(strerror, "Fax", MessageBoxButtons.OK, MessageBoxIcon.Warning);
							return false;
						}
						try
						{
							objimages.SaveRawFile(objstream, strfile);
						}
						catch (Exception ex)
						{
							LogMessage(ex.ToString());
							MessageBox.Show(ex.ToString(), "Fax", MessageBoxButtons.OK, MessageBoxIcon.Warning);
							DbHTTPCloseHttpRequest(ref objresp, ref objstream, ref objsr, ref strerror);
							return false;
						}
						DbHTTPCloseHttpRequest(ref objresp, ref objstream, ref objsr, ref strerror);
					}
				}
			}
			// Joining is attempted only when at least one image page was saved; a failure aborts
			// before the fax program is started.
			if (objimages.FileNames.Count > 0)
			{
				if (!JoinAttachments("FaxOut", objimages, true, ref strerror))
				{
					MessageBox.Show(strerror, "Fax", MessageBoxButtons.OK, MessageBoxIcon.Warning);
					return false;
				}
			}
			// Image pages and text files are merged into one list so that the request file names
			// every attachment, and an empty list aborts with a warning.
			ImageProcessor objattachments = new ImageProcessor();
			objattachments.FileNames.AddRange(objimages.FileNames);
			objattachments.FileNames.AddRange(objotherformats.FileNames);
			if (objattachments.FileNames.Count == 0)
			{
				MessageBox.Show("None of the attachments were successfully processed", "Fax", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return false;
			}

			// The fax program path is read from the dbclient general settings in HKCU; an empty or
			// missing value stops the fax.
			string strexeapp = RegEdit.GetSetting($"HKEY_CURRENT_USER\\SOFTWARE\\VB and VBA Program Settings\\dbclient\\general", "fax_executable_path", "");
			if (String.IsNullOrEmpty(strexeapp))
			{
				MessageBox.Show("Cannot find faxing application. Unable to send fax.", "Fax", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return false;
			}

			string strdir = Path.GetTempPath() + "DbWebQ\\FaxOut\\";
			string strapppath = strdir + "req.tmp";
			// The request file is always req.tmp in the FaxOut temp folder, so each fax run
			// overwrites the previous one.
			if (!GenerateRequestFile(strapppath, objattachments.FileNames, "", "", "", ""))
				return false;

			// The argument is "RQ:" followed by the request file path; for the newer client the
			// whole token is quoted so a temp path containing spaces stays a single argument.
			if (m_dbinisettings.OldFaxClient)
				TryShellFaxProcess("Fax Document", strexeapp, "RQ:" + strapppath, strdir);
			else
				TryShellFaxProcess("Fax Document", strexeapp, "\"RQ:" + strapppath + "\"", strdir);
			foreach (Document objdoc in m_documents)
			{
				Document objtheother = objdoc;
				// Only the per-blob folders are purged; files written directly into FaxOut, such
				// as the text pages and req.tmp, are left in place.
				if (m_dbinisettings.DeletePostFax)
				{
					FileHandler.PurgeFolder(Path.GetTempPath() + "DbWebQ\\" + objtheother.BlobValue.ToString());
				}
			}
			return true;
		}

		/// <summary>
		/// Returns true only when the EmailToPDF setting is on and the blob type is one of the
		/// listed values, where 255, 256 and 257 also match when combined with the container flag.
		/// </summary>
		private bool emailtopdfenabled(int blobtype)
		{
			if (m_dbinisettings.EmailToPDF)
			{
				// We only expose the Email To PDF feature for blob types that could be converted by Helper app if it exists
				if (blobtype == 1 || blobtype == 255 || blobtype == (int)(255u | DbArchiveIF.BT_CONTAINER) ||
					blobtype == 2 || blobtype == 11 || blobtype == 4 ||
					blobtype == 257 || blobtype == (int)(257u | DbArchiveIF.BT_CONTAINER) ||
					blobtype == 256 || blobtype == (int)(256u | DbArchiveIF.BT_CONTAINER))
					return true;
			}
			return false;
		}

		/// <summary>
		/// Builds one ImageProcessor per document, stored in listIPs at the same index as the
		/// document in m_documents, so the attachment loop can pair them by position. PDF-capable
		/// documents are fetched once as a converted PDF, and all others page by page in their
		/// native format; the collected file paths are then passed to MAPI in a single message.
		/// </summary>
		private bool EmailDocuments()
		{
			string strextn = "";
			string strerrormessage = "";
			List<ImageProcessor> listIPs = new List<ImageProcessor>();
			foreach (Document objdoc in m_documents)
			{
				Document objtheother = objdoc;
				ImageProcessor objips = new ImageProcessor();
				listIPs.Add(objips);
				if (emailtopdfenabled(objtheother.BlobType))
				{
					strextn = ".pdf";
					// A single converted file is requested with PAGEIDX=1 and USAGE=PDF, however
					// many sides the document has.
					string strurl = $"{m_dbwebqhosturl}{m_dbwebqurl}?{m_dbqcmdname}=GETBLOBCONVERT&{m_sidname}={m_sidvalue}&{m_blobname}={objtheother.BlobValue}&{m_blobtypename}={objtheother.BlobType}&PAGEIDX=1&USAGE=PDF";
					LogMessage("Email to: " + strurl);
					string strfile = FileHandler.GetTempFileName($"{objtheother.BlobValue}_1", strextn, $"DbWebQ\\{objtheother.BlobValue}");
					HttpWebResponse objresp = null;
					Stream objstream = null;
					StreamReader objsr = null;
					if (!DbHTTPOpenHttpRequest(strurl, ref objresp, ref objstream, ref objsr, ref strerrormessage))
					{
						LogMessage(strerrormessage);
						MessageBox.Show(strerrormessage, "Email", MessageBoxButtons.OK, MessageBoxIcon.Warning);
						return false;
					}
					try
					{
						objips.SaveRawFile(objstream, strfile);
					}
					catch (Exception ex)
					{
						LogMessage(strerrormessage);
						MessageBox.Show(ex.ToString(), "Email", MessageBoxButtons.OK, MessageBoxIcon.Warning);
						DbHTTPCloseHttpRequest(ref objresp, ref objstream, ref objsr, ref strerrormessage);
						return false;
					}
					DbHTTPCloseHttpRequest(ref objresp, ref objstream, ref objsr, ref strerrormessage);
				}
				else
				{
					// Must save these files in their native format as individual pages
					if (!String.IsNullOrEmpty(objtheother.Extension))
						strextn = objtheother.Extension;
					else
					{
						if (objtheother.BlobType == 257 || objtheother.BlobType == 11 || objtheother.BlobType == (int)(257u | DbArchiveIF.BT_CONTAINER))
							strextn = ".jpg";
						else
							strextn = ".tif";
					}
					for (int iindex = 0; iindex < objtheother.TotalSides; iindex++)
					{
						string strurl = $"{m_dbwebqhosturl}{m_dbwebqurl}?{m_dbqcmdname}=GETBLOBCACHE&{m_sidname}={m_sidvalue}&{m_blobname}={objtheother.BlobValue}&{m_blobtypename}={objtheother.BlobType}&PAGEIDX={iindex + 1}";
						LogMessage("Email to: " + strurl);
						string strfile = FileHandler.GetTempFileName($"{objtheother.BlobValue}_{(iindex + 1).ToString()}", strextn, $"DbWebQ\\{objtheother.BlobValue}");
						HttpWebResponse objresp = null;
						Stream objstream = null;
						StreamReader objsr = null;
						if (!DbHTTPOpenHttpRequest(strurl, ref objresp, ref objstream, ref objsr, ref strerrormessage))
						{
							LogMessage(strerrormessage);
							MessageBox.Show(strerrormessage, "Email", MessageBoxButtons.OK, MessageBoxIcon.Warning);
							return false;
						}
						try
						{
							objips.SaveRawFile(objstream, strfile);
						}
						catch (Exception ex)
						{
							LogMessage(strerrormessage);
							MessageBox.Show(ex.ToString(), "Email", MessageBoxButtons.OK, MessageBoxIcon.Warning);
							DbHTTPCloseHttpRequest(ref objresp, ref objstream, ref objsr, ref strerrormessage);
							return false;
						}
						DbHTTPCloseHttpRequest(ref objresp, ref objstream, ref objsr, ref strerrormessage);
					}
				}
				// Don't join the pdf files or the audio, video or ascii, as they stay as single pages
				if (!m_dbinisettings.EmailToPDF)
				{
					// Because this gate checks the setting rather than the document, turning
					// EmailToPDF on skips joining for every document, including those that were
					// fetched page by page; types 11 and 257 are never joined.
					if ((objtheother.BlobType == 1) || (objtheother.BlobType == 255) || (objtheother.BlobType == (int)(255u | DbArchiveIF.BT_CONTAINER)) ||
						(objtheother.BlobType == 2) || (objtheother.BlobType == 4) ||
						(objtheother.BlobType == 256) || (objtheother.BlobType == (int)(256u | DbArchiveIF.BT_CONTAINER)))
					{
						if (!JoinAttachments(objtheother.BlobValue.ToString(), objips, false, ref strerrormessage))
						{
							LogMessage("Joining failed: " + strerrormessage);
							MessageBox.Show(strerrormessage, "Email", MessageBoxButtons.OK, MessageBoxIcon.Warning);
							return false;
						}
					}
				}
			}
			int iattachmentcount = 0;
			int i = 0;
			string strattachments = "";
			foreach (Document objdoc in m_documents)
			{
				Document objtheother = objdoc;
				// Relies on listIPs holding exactly one entry per document, in the same order as
				// m_documents.
				ImageProcessor objips = listIPs[i];
				foreach (string file in objips.FileNames)
				{
					// Attachment paths are sent as one string, each followed by CRLF, with the
					// count passed separately to MailSend.
					strattachments = strattachments + file + "\r\n";
					iattachmentcount++;
				}
				i++;
			}
			if (iattachmentcount == 0)
			{
				MessageBox.Show("None of the attachments were successfully processed", "Email", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return false;
			}
			int iret = 0;
			string strmessage = "Attached are the documents that have been retrieved from the DbArchive system.";
			iret = MapiIf.MailSend("", "", "", strmessage, strattachments, iattachmentcount);
			// A user cancel is treated like success, so the temp folders are still purged; any
			// other MAPI code returns before the cleanup.
			if (iret != MapiIf.MAPI_E_SUCCESS && iret != MapiIf.MAPI_E_USER_ABORT)
			{
				MessageBox.Show("Mapi error with code " + iret, "Email", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return false;
			}

			// Here is where we cleanup any emailed archives
			foreach (Document objdoc in m_documents)
			{
				Document objtheother = objdoc;
				string strtemp = Path.GetTempPath() + "DbWebQ\\" + objtheother.BlobValue.ToString();
				if (m_dbinisettings.DeletePostEmail)
				{
					FileHandler.PurgeFolder(strtemp);
				}
			}

			return true;
		}

		/// <summary>
		/// Cancelling the print dialog counts as success and leaves the handler's earlier PrintRefs
		/// untouched, because they are cleared only after OK.
		/// </summary>
		private bool PrintDocuments()
		{
			PrintDialog objprintdialog = new PrintDialog();
			objprintdialog.Document = m_printhandler;
			if (objprintdialog.ShowDialog() != DialogResult.OK)
				return true;
			m_printhandler.PrintRefs.Clear();

			foreach (Document objdoc in m_documents)
			{
				Document objtheother = objdoc;
				for (int iindex = 0; iindex < objtheother.TotalSides; iindex++)
				{
					// Every side becomes one GETBLOBCACHE URL handed to the print handler rather
					// than downloaded here; type 3 blobs are queued with kind 2 and all others
					// with kind 1.
					string strpath = m_dbwebqhosturl + m_dbwebqurl + "?" + m_dbqcmdname + "=GETBLOBCACHE" + "&" + m_sidname + "=" + m_sidvalue + "&" + m_blobname + "=" + objtheother.BlobValue + "&" + m_blobtypename + "=" + objtheother.BlobType + "&PAGEIDX=" + (iindex + 1);
					if (objtheother.BlobType == 3)
						m_printhandler.AddPrintRef(strpath, 2);
					else
						m_printhandler.AddPrintRef(strpath, 1);
				}
			}
			m_printhandler.Print();
			return true;
		}

		private bool AssembleSelectedDocuments()
		{
			// The previous selection is discarded first, so a failed parse leaves m_documents
			// holding only the documents built before the error.
			m_documents.Clear();
			List<string> tagnames = new List<string>();
			if (String.IsNullOrEmpty(m_tagnames) || String.IsNullOrEmpty(m_tagvalues))
			{
				LogMessage("Incomplete tag data");
				return false;
			}
			// Assemble the tag names array
			string[] strarraytagnames = m_tagnames.Split('&');
			if (strarraytagnames.Length == 0)
			{
				LogMessage("Unable to find any tag names");
				LogMessage("Tag names HTML " + m_tagnames);
				LogMessage("Tag values HTML " + m_tagvalues);
				return false;
			}
			string[] strarraytagvalues = m_tagvalues.Split('&');
			if (strarraytagvalues.Length == 0)
			{
				LogMessage("Unable to find any tag values");
				LogMessage("Tag names HTML " + m_tagnames);
				LogMessage("Tag values HTML " + m_tagvalues);
				return false;
			}
			foreach (string strtagname in strarraytagnames)
			{
				int iat = strtagname.IndexOf('=');
				// Each name entry needs an '=' with at least one character after it; only the text
				// after the '=' is kept, and its position becomes the tag index.
				if (iat < 0 || iat >= strtagname.Length - 1)
				{
					LogMessage("Invalid tag names format");
					LogMessage("Tag names HTML " + m_tagnames);
					LogMessage("Tag values HTML " + m_tagvalues);
					return false;
				}
				string strvalue = strtagname.Substring(iat + 1);
				tagnames.Add(strvalue);
			}
			foreach (string strtagvalue in strarraytagvalues)
			{
				int iat = strtagvalue.IndexOf('=');
				// Unlike tag names, a value entry may end with its '=', which gives an empty tag
				// value.
				if (iat < 0 || iat > strtagvalue.Length - 1)
				{
					LogMessage("Invalid tag values format");
					LogMessage("Tag names HTML " + m_tagnames);
					LogMessage("Tag values HTML " + m_tagvalues);
					return false;
				}
				string strlabel = strtagvalue.Substring(0, iat);
				string strvalue = strtagvalue.Substring(iat + 1);
				int id1 = strlabel.IndexOf('D');
				int id2 = strlabel.IndexOf('T');
				// The label must start with 'D' and contain a 'T' that is neither at the start nor
				// at the end, for example "D3T0".
				if (id1 != 0 || id1 >= strlabel.Length - 1 || id2 <= 0 || id2 >= strlabel.Length - 1 || id2 - id1 < 1)
				{
					LogMessage("Invalid label in tag values");
					LogMessage("Tag names HTML " + m_tagnames);
					LogMessage("Tag values HTML " + m_tagvalues);
					return false;
				}
				string strdocindex = "";
				string strtagindex = "";
				int idocindex = 0;
				int itagindex = 0;
				// For "D12T3" the characters between D and T give document 12 and those after T
				// give tag 3; a label such as "DT3" yields an empty document index, which fails to
				// parse below.
				strdocindex = strlabel.Substring(id1 + 1, id2 - (id1 + 1));
				strtagindex = strlabel.Substring(id2 + 1);
				if (!Int32.TryParse(strdocindex, out idocindex))
				{
					LogMessage("Invalid document index");
					LogMessage("Tag names HTML " + m_tagnames);
					LogMessage("Tag values HTML " + m_tagvalues);
					return false;
				}
				if (!Int32.TryParse(strtagindex, out itagindex))
				{
					LogMessage("Invalid tag index");
					LogMessage("Tag names HTML " + m_tagnames);
					LogMessage("Tag values HTML " + m_tagvalues);
					return false;
				}
				if (itagindex < 0 || idocindex < 0)
				{
					LogMessage("Document or tag index specifies a negative value.");
					LogMessage("Tag names HTML " + m_tagnames);
					LogMessage("Tag values HTML " + m_tagvalues);
					return false;
				}
				// Document indexes must arrive in order: an entry may refer to the last document
				// (Count-1) or start the next one (Count). With 2 documents built, index 1 or 2 is
				// accepted, while 0 or 3 fails.
				if ((idocindex > m_documents.Count) || (idocindex < (m_documents.Count - 1)))
				{
					LogMessage("Invalid document index sequence");
					LogMessage("Tag names HTML " + m_tagnames);
					LogMessage("Tag values HTML " + m_tagvalues);
					return false;
				}
				else
				{
					if (idocindex == m_documents.Count)
					{
						m_documents.Add(new Document());
						// Every new document receives the same DocIdValue as its name.
						m_documents[idocindex].Name = m_docidvalue;
					}
				}
				if (itagindex < 0 || itagindex > (tagnames.Count - 1))
				{
					LogMessage("Invalid tag index sequence");
					LogMessage("Tag names HTML " + m_tagnames);
					LogMessage("Tag values HTML " + m_tagvalues);
					return false;
				}
				// The tag index selects a name by its position in TagNames, so TagNames and the
				// labels in TagValues must use the same numbering.
				m_documents[idocindex].Tags.AddTagData(tagnames[itagindex], strvalue);
			}
			return true;
		}

		private bool UnpackDocuments()
		{
			bool bmultitype = false;
			int itotaldocuments = 0;
			string strdocuments = "";
			// This only picks the caption for the warning; the same three-way choice is made in
			// ExportDocuments.
			if (m_dbqcmdvalue.ToUpper() == "MULTIEMAIL")
				strdocuments = "Email";
			else if (m_dbqcmdvalue.ToUpper() == "MULTIFAX")
				strdocuments = "Fax";
			else
				strdocuments = "Print";
			foreach (Document objdoc in m_documents)
			{
				// UnpackDocument adds to the shared counters for each document, and the first
				// document that fails stops the whole export.
				if (!UnpackDocument(objdoc, ref itotaldocuments, ref bmultitype))
					return false;
			}
			// Even if every document unpacks, a selection that counts zero usable documents aborts
			// with a warning.
			if (itotaldocuments == 0)
			{
				MessageBox.Show("Process aborted, selection did not contain any documents with the appropriate blob type.", strdocuments, MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return false;
			}
			return true;
		}

		private string TagsToURLPart(Tags objtags)
		{
			string strurlpart = "";
			for (int iindex = 0; iindex < objtags.Names.Count; iindex++)
			{
				string strname = objtags.Names[iindex];
				string strvalue = objtags.Values[iindex];
				// Each tag becomes an equality condition, for example names [A,B] with values
				// [x,y] give "S0F=A&S0O=EQ&S0V=x&S1F=B&S1O=EQ&S1V=y"; values are read from Values
				// at the same index as Names.
				string strcondition = String.Format("S{0}F={1}&S{0}O=EQ&S{0}V={2}", iindex, strname, strvalue);
				if (iindex > 0)
					strurlpart += "&";
				strurlpart += strcondition;
			}
			// A Tags object with no names returns an empty string.
			return strurlpart;
		}
	}
}
