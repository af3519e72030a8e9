/*
 * Acquires images from named sources and returns the captured pages. Each source is a subfolder of
 * a sources folder holding a ScanSource.xml and per-type settings files. Public entry points check
 * the busy flags, find the source by name, then branch by acquisition type: the kfx path (KScan
 * and KImgp controls driven by INI settings and page events), the TWAIN path (a DbTWAIN form
 * raising PageEnd2) or the built-in file import path. Every path appends to the shared m_pages
 * list, which an optional barcode pass may fill before it is copied out, logged and cleared.
 * Outcome codes are kept in m_acquireerrorstatus.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;
using System.Threading;
using System.Collections;
using System.Runtime.InteropServices;
using ZALBEREN.Globalization;

namespace DbAcquire
{
    /// <summary>
    /// Holds all acquisition state for one caller. Entry points are refused while
    /// m_deviceprocessing or m_dialogisopen is set, so only one acquisition or settings dialog runs
    /// at a time through this instance.
    /// </summary>
    public class DbImageAcquire : System.ComponentModel.Component
    {
        #region Module Data Declaration
        /// <summary>
        /// Scanner control for device access. It stays null until kfxLoadControls finds the runtime
        /// and takes the control from a frmKfxLic instance, and its event handlers are attached
        /// only at that moment.
        /// </summary>
        private AxKScanLib.AxKScan axKScan1;
        /// <summary>
        /// Image processing control, used for barcode detection and the clean-up dialogs.
        /// kfxConnectToChannel hands its dispatch to the scanner control before any device action.
        /// </summary>
        private AxKimgpLib.AxKImgp axKImgp1;

        /// <summary>
        /// Outcome codes kept in m_acquireerrorstatus. The value is 0 while a run is pending, is
        /// replaced by the page count when a run ends without incident, and by one of the two
        /// negative codes when a run is aborted or fails.
        /// </summary>
        private const int YET_TO_ACQUIRE = 0;
        private const int ACQUIRED_ABORTED = -1;
        private const int ACQUIRED_ERROR = -2;

        /// <summary>
        /// Return codes of kfxConnectToChannel. Every caller treats a value at or below
        /// KFX_NOTCONNECTED as failure, so both 0 and -1 stop the operation.
        /// </summary>
        private const int KFX_NOTCONNECTED = 0;
        private const int KFX_DEVICEERROR = -1;
        private const int KFX_DEVICESUCCESS = 1;
        /// <summary>
        /// Return codes of kfxLoadSettings. KFX_SETTINGSNOTFOUND shares the value 0 with
        /// KFX_NOTCONNECTED, and full success reuses KFX_DEVICESUCCESS.
        /// </summary>
        private const int KFX_SETTINGSNOTFOUND = 0;
        private const int KFX_SETTINGSLOADFAILED = -1;

        /// <summary>
        /// Next PG number handed out in the kfx and TWAIN paths. It is set from NextFileIndex
        /// before a run, and axKScan1_PageEnd advances it once per saved page side.
        /// </summary>
        private int m_acquireoutfileidx = 1;
        /// <summary>
        /// Target folder with a trailing separator, kept so that page-end handlers can build output
        /// file names by concatenation.
        /// </summary>
        private string m_scantargetfolder = "";
        /// <summary>
        /// Page being filled. A front-side event creates it and adds it to m_pages, and the
        /// back-side event that follows writes into the same object.
        /// </summary>
        private Page m_acquiredpage = null;
        /// <summary>
        /// True for the whole of a public ImageAcquire call, so that DeviceBusy and IsBusy refuse
        /// other operations while event-driven scanning is still running.
        /// </summary>
        private bool m_deviceprocessing = false;
        /// <summary>
        /// One FimpRef per page handed to the scanner control during file import, in feed order.
        /// PageEnd indexes it by m_pageendexecuted - 1 to learn which source file each page came
        /// from.
        /// </summary>
        private List<FimpRef> m_fimpflattenedrefs = new List<FimpRef>();

        /// <summary>
        /// Source files chosen for the current file import run, in the order they are fed; null
        /// when the choice was cancelled or failed.
        /// </summary>
        private string[] m_fileimports = null;
        /// <summary>
        /// Number of source files already handed to the control, which is also the index of the
        /// next file in m_fileimports.
        /// </summary>
        private int m_fimpfileindex = 0;
        /// <summary>
        /// Pages already served from the current multi-page source file. The 1-based PSPage is
        /// always this value plus one at the time it is set.
        /// </summary>
        private short m_fimppaneidx = 0;
        /// <summary>
        /// Number of page-end events in the current kfx run; kfxImageAcquire resets it to 0.
        /// </summary>
        private int m_pageendexecuted = 0;

        /// <summary>
        /// Set by the progress dialog's intervention button during the built-in file import; the
        /// import loop checks it after each frame and after each file.
        /// </summary>
        private bool m_dbfimpabort = false;

        /// <summary>
        /// Source used by the most recent ImageAcquire. Event handlers and the import loop read its
        /// PostImportSource, ProgressDisplay and BarcodeDefer values.
        /// </summary>
        private DbAcqCommon.AcqSource m_acqsource = null;
        /// <summary>
        /// Settings loaded from the source's XML files. They are kept between calls when cache mode
        /// is used and are cleared by ResetAcquisitionCache.
        /// </summary>
        private DbAcqCommon.TWAINProps m_twainprops = null;
        private DbAcqCommon.FileImportProps m_fimpprops = null;
        private DbAcqCommon.AbFrBarcodeProps m_abfrbarcodeprops = null;
        private DbAcqCommon.BIBarcodeProps m_bibarcodeprops = null;

        /// <summary>
        /// Sources folder from the last public call, used by the overloads that take no folder
        /// argument.
        /// </summary>
        private String m_sourcesfolder = "";
        /// <summary>
        /// Set while a DeviceSettings or Barcodes call shows its dialogs, so other entry points
        /// refuse to start.
        /// </summary>
        private bool m_dialogisopen = false;
        
        /// <summary>
        /// TWAIN instance
        /// </summary>
        private DbTWAIN.frmTWAIN m_frmTWAIN = new DbTWAIN.frmTWAIN();
        /// <summary>
        /// Progress form of a kfx batch run, created in axKScan1_BatchStart and closed in
        /// axKScan1_BatchEnd.
        /// </summary>
        private frmdbacProgress frmprog = null;

        /// <summary>
        /// Reported back by the acquisition configuration dialog. When true, the next public call
        /// drops cached settings and releases the reserved device.
        /// </summary>
        private bool m_devicesettingsdirty = false;
        /// <summary>
        /// Colour mode used for kfx file import, where the scanner control's colour setting does
        /// not apply. kfxSaveSettings writes it to the INI file and kfxLoadSettings reads it back.
        /// </summary>
        private KScanLib.enumContants m_kfxcolormode = KScanLib.enumContants.KS_BITONAL;
   
        /// <summary>
        /// Pages of the current run, filled by the page-end handlers or by the import loop. The
        /// internal ImageAcquire clears it at the start and again after copying it out.
        /// </summary>
        private List<Page> m_pages = new List<Page>();
        /// <summary>
        /// Set by axKScan1_ErrorEvent. kfxImageScan reports a run that raised any error as failed.
        /// </summary>
        private bool m_kfxerrorreported = false;
        private int m_acquireerrorstatus = YET_TO_ACQUIRE;
        private string m_acquireerrorstatusmsg = "";

        /// <summary>
        /// Engine created by AbFrLoadIfSpecified. It is null when the AbFr module is not configured
        /// or its engine failed to load.
        /// </summary>
        private DbAcqCommon.AbFrEngine m_abbyybarcodes = null;
        private string errortitle = MessageFactory.GetString("DbAcquire_Title", "DbAcquire");

        /// <summary>
        /// Barcode request of the current TWAIN run, read by ProcessPageEndEvent for each page.
        /// </summary>
        private bool m_twbarcodes = false;
        /// <summary>
        /// Becomes true at the first page-end event, so that a later paper-out error is treated as
        /// the normal end of the feeder stack rather than reported.
        /// </summary>
        private bool m_ignorepaperout = false;

        #endregion

        #region WindowsFormsCode
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private IContainer components = null;
        /// <summary>
        /// File picker used by GetFileImportsCommonDialog; InitializeComponent creates it.
        /// </summary>
        private OpenFileDialog openFileDialog1;

        /// <summary>
        /// Builds only the file dialog. The device controls, TWAIN form settings and barcode engine
        /// are loaded later, when an operation needs them.
        /// </summary>
        public DbImageAcquire()
		{

			InitializeComponent();
        }

		/// <summary>
		/// Registers with the designer container, so disposing the container also disposes this
		/// component.
		/// </summary>
		public DbImageAcquire(System.ComponentModel.IContainer container)
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			container.Add(this);

			InitializeComponent();
		}


        #endregion

        #region Multi scan source mngt code
        /// <summary>
        /// Determine the next directory index for a new source.
        /// </summary>
        /// <returns>next directory index</returns>
        internal int NextDirectoryIndex()
        {
            // Uses the sources folder stored by the last public call.
            return NextDirectoryIndex(m_sourcesfolder);
        }

        /// <summary>
        /// Scans the subfolder names of sourcesfolder for ACQUIRE (any case) followed by a number,
        /// and returns the largest such number plus one. For subfolders Acquire3, ACQUIRE12 and
        /// Other it returns 13. With no matching subfolder it returns 1, and it also returns 1 if
        /// the folder cannot be listed.
        /// </summary>
        internal int NextDirectoryIndex(String sourcesfolder)
        {
            int procdiridx = 0;
            List<string> dirnames = new List<string>();
            string[] scansourcedirs = null;

            try
            {
                scansourcedirs = Directory.GetDirectories(sourcesfolder);

                foreach (string scansourcedir in scansourcedirs)
                {
                    // Takes the last path component. A path without a separator, or one ending in
                    // a separator, is skipped.
                    int filenameindex = scansourcedir.LastIndexOfAny(new char[] { '\\', '/' });
                    if ((filenameindex < 0) || (filenameindex == (scansourcedir.Length - 1)))
                        continue;

                    string fnm = scansourcedir.Substring(filenameindex + 1);

                    string pfx = "ACQUIRE";
                    int pfxl = pfx.Length;

                    // The name must be longer than the prefix, so a folder named just ACQUIRE is
                    // ignored.
                    if (fnm.Length > pfxl)
                    {
                        if (fnm.Substring(0, pfxl).ToUpper() == pfx)
                        {
                            string remainder = fnm.Substring(pfxl);
                            int val = 0;
                            // TryParse accepts a sign, so a name like ACQUIRE-2 parses to -2 and
                            // never raises the maximum above its starting 0.
                            if (Int32.TryParse(remainder, out val))
                            {
                                if (val > procdiridx)
                                    procdiridx = val;
                            }
                        }
                    }
                }
            }
            catch
            {
                // Any listing error yields index 1 instead of an exception.
                return 1;
            }
            return procdiridx + 1;
        }


        internal string GetSourcesFolder()
        {
            // Folder from the last public call; empty before any call has set it.
            return m_sourcesfolder;
        }

        /// <summary>
        /// Get the available source names within the specified source folder
        /// </summary>
        /// <param name="sourcesfolder">folder to check</param>
        /// <returns>list of source names</returns>
        public List<string> GetSources(string sourcesfolder)
        {
            // Collects the Name of every subfolder whose ScanSource.xml loads and has a non-empty
            // name. An error is logged, and the names found before it are still returned.
            List<string> sourcenames = new List<string>();
            string[] scansourcedirs = null;
            DbAcqCommon.AcqSource acqsource;
            string errormessage = "";

			DbAcqCommon.Globals.LogEventMessage("DbAcquire Version " + GetDbAcquireVersion());
			DbAcqCommon.Globals.LogEventMessage("Started GetSources");
            try
            {
                scansourcedirs = Directory.GetDirectories(sourcesfolder);

                foreach (string scansourcedir in scansourcedirs)
                {
                    // Source definition file inside each source subfolder; subfolders without it
                    // are not sources.
                    string scansourcexml = scansourcedir + "\\ScanSource.xml";
                    if (File.Exists(scansourcexml))
                    {
                        acqsource = new DbAcqCommon.AcqSource();
                        if (acqsource.LoadXML(scansourcexml, ref errormessage))
                        {
                            if (!String.IsNullOrEmpty(acqsource.Name))
                                sourcenames.Add(acqsource.Name);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());					
            }
			
			DbAcqCommon.Globals.LogEventMessage("Finished GetSources, count:" + sourcenames.Count);
            return sourcenames;
        }

        internal List<DbAcqCommon.AcqSource> GetSourcesProperties(string sourcesfolder)
        {
            // Like GetSources, but returns the loaded AcqSource objects. Each has Folder set to
            // its subfolder plus a trailing separator, so later code can build settings file names
            // by plain concatenation.
            List<DbAcqCommon.AcqSource> sourcenames = new List<DbAcqCommon.AcqSource>();
            string[] scansourcedirs = null;
            DbAcqCommon.AcqSource acqsource;
            string errormessage = "";

            try
            {
                scansourcedirs = Directory.GetDirectories(sourcesfolder);

                foreach (string scansourcedir in scansourcedirs)
                {
                    string scansourcexml = scansourcedir + "\\ScanSource.xml";
                    if (File.Exists(scansourcexml))
                    {
                        acqsource = new DbAcqCommon.AcqSource();
                        if (acqsource.LoadXML(scansourcexml, ref errormessage))
                        {
                            if (!String.IsNullOrEmpty(acqsource.Name))
                            {
                                string sf = scansourcedir;
                                DbAcqCommon.Globals.AppendTrailingDirSeparators(ref sf);
                                acqsource.Folder = sf;
                                sourcenames.Add(acqsource);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
            }
            return sourcenames;
        }

        public bool DeviceBusy
        {
            get
            {
                // Busy if an acquisition or dialog call of this instance is running, or if the
                // scanner control reports the device busy. A failure querying the control is
                // logged and counts as not busy.
                if (m_deviceprocessing)
                    return true;
				if (m_dialogisopen)
					return true;
                try
                {
                    if (axKScan1 != null)
                    {
                        if (axKScan1.DeviceBusy)
                        {
                            return true;
                        }
                    }
                }
                catch (Exception ex)
                {
	               DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                }
                return false;
            }
        }

		/// <summary>
		/// Same test as DeviceBusy without the device query, but it tells the user why the call is
		/// refused. Each public entry point calls it first and returns at once on true.
		/// </summary>
		private bool IsBusy()
		{
			if (m_deviceprocessing)
			{
                MessageBox.Show("Image acquisition process currently in operation.", errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return true;
			}
			if (m_dialogisopen)
			{
                MessageBox.Show("Image acquisition dialog is currently open,\r\nthis must be closed before attempting this operation.", errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return true;
			}
			return false;
		}

        /// <summary>
        /// Presents interface for the management of the image acquisition sources
        /// </summary>
        /// <param name="sourcesfolder">sources folder</param>
        /// <param name="importfolder">default import file folder</param>
        /// <param name="colorpermitted">flag determines if color acquiring has been permitted</param>
        public void ManageSources(string sourcesfolder, string importfolder, bool colorpermitted)
        {
            // Delegates with an empty post-import folder.
            ManageSources(sourcesfolder, importfolder, "", colorpermitted);
        }

        /// <summary>
        /// Presents interface for the management of the image acquisition sources
        /// </summary>
        /// <param name="sourcesfolder">sources folder</param>
        /// <param name="importfolder">default import file folder</param>
        /// <param name="postimportfolder">default post import file folder</param>
        /// <param name="colorpermitted">flag determines if color acquiring has been permitted</param>
        public void ManageSources(string sourcesfolder, string importfolder, string postimportfolder, bool colorpermitted)
        {
			// Refused while an acquisition or dialog is active.
			if (IsBusy())
				return;

            // An empty import folder is passed on unchanged; any other value gets a trailing
            // separator.
            if (!String.IsNullOrEmpty(importfolder))
                DbAcqCommon.Globals.AppendTrailingDirSeparators(ref importfolder);
			DbAcqCommon.Globals.LogEventMessage("DbAcquire Version " + GetDbAcquireVersion());
            DbAcqCommon.Globals.LogEventMessage("Started ManageSources sourcesfolder:" + sourcesfolder + " importfolder:" + importfolder);
			
			DbAcqCommon.Globals.AppendTrailingDirSeparators(ref sourcesfolder);
            // Pending dirty settings are dropped and the device released, so the sources dialog
            // works from the saved files.
            if (m_devicesettingsdirty)
                ResetAcquisitionCache();

            // Stored before the dialog opens, so that calls made without a folder argument use
            // this folder.
            m_sourcesfolder = sourcesfolder;
			
            // The dialog receives this instance and runs modally; all source editing happens
            // inside it.
            frmdbacScanSourcesConfig frmsources = new frmdbacScanSourcesConfig(sourcesfolder, this);
            frmsources.FormCaption = string.Format(MessageFactory.GetString("DbAcquire_frmScanSources_Caption", "DbAquire ({0})"), GetDbAcquireVersion());
            frmsources.ColorPermitted = colorpermitted;
            frmsources.ImportFolder = importfolder;
            frmsources.PostImportFolder = postimportfolder;
            frmsources.ShowDialog();
            DbAcqCommon.Globals.LogEventMessage("Finished ManageSources");
        }

        /// <summary>
        /// Forgets every cached settings object and releases a reserved kfx device, so the next
        /// operation reloads everything from the source's files. Clears the dirty flag afterwards.
        /// </summary>
        private void ResetAcquisitionCache()
        {
            m_twainprops = null;
            m_bibarcodeprops = null;
            m_abfrbarcodeprops = null;
            m_fimpprops = null;
            UnconnectCurrentDevice();
            m_devicesettingsdirty = false;
        }

        /// <summary>
        /// Presents interface for the management of the image acquisition sources
        /// </summary>
        /// <param name="sourcesfolder">default path for image acquisition sources</param>
        /// <param name="colorpermitted">flag determines if color acquiring has been permitted</param>
        public void ManageSources(string sourcesfolder, bool colorpermitted)
        {
            // Delegates with no import folder.
            ManageSources(sourcesfolder, "", colorpermitted);
        }

        /// <summary>
        /// Presents interface for the direct management of the image acquisition device
        /// </summary>
        /// <param name="sourcesfolder">default path for image acquisition sources</param>
        /// <param name="sourcename">specified source</param>
        /// <param name="colorpermitted">flag determines if color acquiring has been permitted</param>
        public void DeviceSettings(string sourcesfolder, string sourcename, bool colorpermitted)
        {
            // Opens the device settings of the named source, then rewrites its ScanSource.xml.
            // That write also stores a FileImport flag that connecting to a kfx channel may have
            // changed.
            string errormessage = "";

			if (IsBusy())
				return;

			DbAcqCommon.Globals.LogEventMessage("DbAcquire Version " + GetDbAcquireVersion());
			DbAcqCommon.Globals.LogEventMessage("Started DeviceSettings");

            // Marks a dialog as open so DeviceBusy and IsBusy report busy until the end of this
            // call.
            m_dialogisopen = true;

            if (m_devicesettingsdirty)
                ResetAcquisitionCache();

			DbAcqCommon.Globals.AppendTrailingDirSeparators(ref sourcesfolder);
            m_sourcesfolder = sourcesfolder;
            // Shows an error message and returns null when no source has this name.
            DbAcqCommon.AcqSource acqsource = ConnectToSource(sourcesfolder, sourcename);
            if (acqsource != null)
            {
                bool fimpstatus = acqsource.FileImport;

                DeviceSettings(acqsource, colorpermitted, true, true);

                // Written whether or not the settings dialog was confirmed.
                acqsource.SaveXML(acqsource.Folder + "ScanSource.xml", ref errormessage);
            }
            m_dialogisopen = false;
			DbAcqCommon.Globals.LogEventMessage("Finished DeviceSettings");
        }

        /// <summary>
        /// Dispatches on acquisition type. kfx first connects and reserves the channel, then opens
        /// its dialog. TWAIN and file import reuse the cached settings object, or create one, and
        /// read their XML file into it before opening their own dialog. Any type that is neither
        /// kfx nor TWAIN is handled as file import.
        /// </summary>
        internal void DeviceSettings(DbAcqCommon.AcqSource acqsource, bool colorpermitted, bool loadsettings, bool savechanges)
        {
            int ret = KFX_NOTCONNECTED;
            string errormessage = "";

            if (acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQ_KOFAX)
            {
                ret = kfxConnectToChannel(acqsource);
                // A failed connection has already shown its message, so nothing more is done.
                if (ret <= KFX_NOTCONNECTED)
                    return;
                kfxDeviceSettings(acqsource, colorpermitted, loadsettings, savechanges);
            }
            else if (acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQ_TWAIN)
            {
                if (m_twainprops == null)
                    m_twainprops = new DbAcqCommon.TWAINProps();
                // The settings file is read on every call, even when an object is already cached.
                m_twainprops.LoadXML(acqsource.Folder + "DbTWAIN.xml", ref errormessage);
                twnDeviceSettings(acqsource, m_twainprops, colorpermitted, savechanges);
            }
            else //ACQ_FILEIMPORT
            {
                if (m_fimpprops == null)
                    m_fimpprops = new DbAcqCommon.FileImportProps();
                m_fimpprops.LoadXML(acqsource.Folder + "DbFileImport.xml", ref errormessage);
                fimpDeviceSettings(acqsource, m_fimpprops, colorpermitted, savechanges);
            }
        }

        /// <summary>
        /// Saves the source properties
        /// </summary>
        /// <param name="acqsource">source definition</param>
        /// <returns>success</returns>
        internal bool SaveProperties(DbAcqCommon.AcqSource acqsource)
        {
            // Saves only the kfx settings and ScanSource.xml, since all optional settings objects
            // are null.
            return SaveProperties(acqsource, null, null, null, null);
        }
        /// <summary>
        /// Writes the type-specific settings passed in, blanks the import folders of a
        /// non-file-import source, and writes barcode settings for the enabled module.
        /// ScanSource.xml is written last. The returned status is the result of that last write,
        /// because each earlier result is overwritten.
        /// </summary>
        internal bool SaveProperties(DbAcqCommon.AcqSource acqsource, DbAcqCommon.TWAINProps twainprops, DbAcqCommon.FileImportProps fimpprops,
            DbAcqCommon.BIBarcodeProps bibarcodeprops, DbAcqCommon.AbFrBarcodeProps abfrbarcodeprops)
        {
            string errormessage = "";
            bool status = false;

            if (acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQ_KOFAX)
                status = kfxSaveSettings(acqsource);
            else if (acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQ_TWAIN)
            {
                if (twainprops != null)
                    status = twainprops.SaveXML(acqsource.Folder + "DbTWAIN.xml", ref errormessage);
            }
            else if (fimpprops != null)
                status = fimpprops.SaveXML(acqsource.Folder + "DbFileImport.xml", ref errormessage);

            // Import and post-import folders apply only to a file import source, so they are
            // cleared before ScanSource.xml is written.
            if (!acqsource.FileImport)
            {
                acqsource.FileImportSource = "";
                acqsource.PostImportSource = "";
            }
            // AbFr settings take precedence when both barcode modules are enabled, the same order
            // used by every other barcode method here.
            if (AbFrEnabled())
            {
                if (abfrbarcodeprops != null)
                    status = abfrbarcodeprops.SaveXML(acqsource.Folder + "AbFrBarcodes.xml", ref errormessage);
            }
            else if (BIEnabled())
            {
                if (bibarcodeprops != null)
                    status = bibarcodeprops.SaveXML(acqsource.Folder + "BIBarcodes.xml", ref errormessage);
            }
            status = acqsource.SaveXML(acqsource.Folder + "ScanSource.xml", ref errormessage);
            return status;
        }

        public void Barcodes(string sourcesfolder, string sourcename)
        {
            // Opens barcode settings for the named source. ScanSource.xml is rewritten only if
            // connecting changed the FileImport flag.
            string errormessage = "";

			if (IsBusy())
				return;

			DbAcqCommon.Globals.LogEventMessage("DbAcquire Version " + GetDbAcquireVersion());
			DbAcqCommon.Globals.LogEventMessage("Started Barcodes");

            m_dialogisopen = true;

            if (m_devicesettingsdirty)
                ResetAcquisitionCache();

			DbAcqCommon.Globals.AppendTrailingDirSeparators(ref sourcesfolder);
            m_sourcesfolder = sourcesfolder;
            DbAcqCommon.AcqSource acqsource = ConnectToSource(sourcesfolder, sourcename);
            if (acqsource != null)
            {
                bool fimpstatus = acqsource.FileImport;

                Barcodes(acqsource, true, true);
                // Connecting to a kfx channel sets FileImport from the kind of channel found, so a
                // change is persisted here.
                if (fimpstatus != acqsource.FileImport)
                    acqsource.SaveXML(acqsource.Folder + "ScanSource.xml", ref errormessage);
            }
            m_dialogisopen = false;
			DbAcqCommon.Globals.LogEventMessage("Finished Barcodes");
        }

        internal bool Barcodes(DbAcqCommon.AcqSource acqsource, bool loadsettings, bool savechanges)
        {
            // Passes the cached barcode fields by reference, so settings the dialog loads or
            // replaces stay cached for later acquisitions.
            return Barcodes(acqsource, ref m_bibarcodeprops, ref m_abfrbarcodeprops, loadsettings, savechanges);
        }
        internal bool Barcodes(DbAcqCommon.AcqSource acqsource, ref DbAcqCommon.BIBarcodeProps bibarcodeprops, ref DbAcqCommon.AbFrBarcodeProps abfrbarcodeprops, bool loadsettings, bool savechanges)
        {
            // For kfx, uses the control's own barcode dialog when the image processing control
            // reports barcode capability; otherwise it falls back to a separate module, as the
            // other types always do. Returns false when the channel cannot be connected or no
            // barcode facility exists, and true once a dialog was shown.
            int ret = KFX_NOTCONNECTED;
            if (acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQ_KOFAX)
            {
                ret = kfxConnectToChannel(acqsource);
                if (ret <= KFX_NOTCONNECTED)
                    return false;

                if (kfxBarcodeCapable())
                    kfxBarcodes(acqsource, loadsettings, savechanges);
                else
                {
                    // Neither separate module is enabled by its registry setting.
                    if (!BIEnabled() && !AbFrEnabled())
                    {
                        MessageBox.Show("Barcode recognition not available", errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        return false;
                    }
                    SepModuleBarcodes(acqsource, ref bibarcodeprops, ref abfrbarcodeprops, loadsettings, savechanges);
                }
            }
            else //must be TWAIN or FileImport
            {
                if (!BIEnabled() && !AbFrEnabled())
                {
                    MessageBox.Show("Barcode recognition not available", errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return false;
                }
                SepModuleBarcodes(acqsource, ref bibarcodeprops, ref abfrbarcodeprops, loadsettings, savechanges);
            }
            return true;
        }

        internal bool SepModuleBarcodeData(DbAcqCommon.BIBarcodeProps bibarcodeprops, DbAcqCommon.AbFrBarcodeProps abfrbarcodeprops, ref string description)
        {
            // Fills description from the AbFr settings when that module is enabled, otherwise from
            // the BI settings; the argument chosen must not be null. Always returns true.
            if (AbFrEnabled())
                AbFrBarcodeData(abfrbarcodeprops, ref description);
            else
                BIBarcodeData(bibarcodeprops, ref description);
            return true;
        }

        private bool BIBarcodeData(DbAcqCommon.BIBarcodeProps bibarcodeprops, ref string description)
        {
            if (bibarcodeprops.BarcodeModuleEnabled)
                description = MessageFactory.GetString("DbAcquire_BarcodeModule_Enabled", "Barcode module enabled");
            else
                description = MessageFactory.GetString("DbAcquire_BarcodeModule_Disabled", "Barcode module disabled");
            return true;
        }
        private bool AbFrBarcodeData(DbAcqCommon.AbFrBarcodeProps abfrbarcodeprops, ref string description)
        {
            if (abfrbarcodeprops.BarcodeModuleEnabled)
                description = MessageFactory.GetString("DbAcquire_BarcodeModule_Enabled", "Barcode module enabled");
            else
                description = MessageFactory.GetString("DbAcquire_BarcodeModule_Disabled", "Barcode module disabled");
            return true;
        }

        internal void SepModuleBarcodes(DbAcqCommon.AcqSource acqsource, ref DbAcqCommon.BIBarcodeProps bibarcodeprops, ref DbAcqCommon.AbFrBarcodeProps abfrbarcodeprops, bool loadsettings, bool savechanges)
        {
            // AbFr takes precedence over BI when both are enabled.
            if (AbFrEnabled())
                AbFrBarcodes(acqsource, ref abfrbarcodeprops, loadsettings, savechanges);
            else
                BIBarcodes(acqsource, ref bibarcodeprops, loadsettings, savechanges);
        }

        private void BIBarcodes(DbAcqCommon.AcqSource acqsource, ref DbAcqCommon.BIBarcodeProps bibarcodeprops, bool loadsettings, bool savechanges)
        {
            // Reloads BI barcode settings from BIBarcodes.xml when asked or when none are held,
            // shows the dialog, and saves on OK only if savechanges is set. The ref parameter lets
            // a freshly loaded object replace the caller's reference.
            string errormessage = "";

            if (loadsettings || (bibarcodeprops == null))
            {
                bibarcodeprops = new DbAcqCommon.BIBarcodeProps();
                bibarcodeprops.LoadXML(acqsource.Folder + "BIBarcodes.xml", ref errormessage);
            }

            frmdbacBIBarcodeProps frmBIBarcodeProps = new frmdbacBIBarcodeProps(acqsource, bibarcodeprops);
            frmBIBarcodeProps.ShowDialog();
            if (frmBIBarcodeProps.OKClicked)
            {
                if (savechanges)
                    bibarcodeprops.SaveXML(acqsource.Folder + "BIBarcodes.xml", ref errormessage);
            }
        }
        private void AbFrBarcodes(DbAcqCommon.AcqSource acqsource, ref DbAcqCommon.AbFrBarcodeProps abfrbarcodeprops, bool loadsettings, bool savechanges)
        {
            // Same flow as BIBarcodes for the AbFr settings and AbFrBarcodes.xml.
            string errormessage = "";

            if (loadsettings || (abfrbarcodeprops == null))
            {
                abfrbarcodeprops = new DbAcqCommon.AbFrBarcodeProps();
                abfrbarcodeprops.LoadXML(acqsource.Folder + "AbFrBarcodes.xml", ref errormessage);
            }

            frmdbacAbFrBarcodeProps frmAbFrBarcodeProps = new frmdbacAbFrBarcodeProps(acqsource, abfrbarcodeprops);
            frmAbFrBarcodeProps.ShowDialog();
            if (frmAbFrBarcodeProps.OKClicked)
            {
                if (savechanges)
                    abfrbarcodeprops.SaveXML(acqsource.Folder + "AbFrBarcodes.xml", ref errormessage);
            }
        }

        internal void Deskew(DbAcqCommon.AcqSource acqsource, bool loadsettings, bool savechanges)
        {
            // Deskew, Despeckle, Deshade, BlackBorderRemoval, EdgeEnhancement, StreakRemoval and
            // LineRemoval share one shape. They refuse non-kfx sources with a message, connect and
            // reserve the channel, then open the matching image processing dialog through the kfx
            // helper.
            int ret = KFX_NOTCONNECTED;
            if (acqsource.AcquistionType != DbAcqCommon.Types.AcquisitionType.ACQ_KOFAX)
            {
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_NotSupportedByAcquisitionType", "Operation is not supported by selected acquisition type."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            ret = kfxConnectToChannel(acqsource);
            if (ret <= KFX_NOTCONNECTED)
                return;
            kfxDeskew(acqsource, loadsettings, savechanges);
        }

        internal void Despeckle(DbAcqCommon.AcqSource acqsource, bool loadsettings, bool savechanges)
        {
            // Same pattern as Deskew, opening the despeckle dialog.
            int ret = KFX_NOTCONNECTED;
            if (acqsource.AcquistionType != DbAcqCommon.Types.AcquisitionType.ACQ_KOFAX)
            {
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_NotSupportedByAcquisitionType", "Operation is not supported by selected acquisition type."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            ret = kfxConnectToChannel(acqsource);
            if (ret <= KFX_NOTCONNECTED)
                return;
            kfxDespeckle(acqsource, loadsettings, savechanges);
        }

        internal void Deshade(DbAcqCommon.AcqSource acqsource, bool loadsettings, bool savechanges)
        {
            // Same pattern as Deskew, opening the deshade dialog.
            int ret = KFX_NOTCONNECTED;
            if (acqsource.AcquistionType != DbAcqCommon.Types.AcquisitionType.ACQ_KOFAX)
            {
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_NotSupportedByAcquisitionType", "Operation is not supported by selected acquisition type."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            ret = kfxConnectToChannel(acqsource);
            if (ret <= KFX_NOTCONNECTED)
                return;
            kfxDeshade(acqsource, loadsettings, savechanges);
        }

        internal void BlackBorderRemoval(DbAcqCommon.AcqSource acqsource, bool loadsettings, bool savechanges)
        {
            // Same pattern as Deskew, opening the black border removal dialog.
            int ret = KFX_NOTCONNECTED;
            if (acqsource.AcquistionType != DbAcqCommon.Types.AcquisitionType.ACQ_KOFAX)
            {
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_NotSupportedByAcquisitionType", "Operation is not supported by selected acquisition type."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            ret = kfxConnectToChannel(acqsource);
            if (ret <= KFX_NOTCONNECTED)
                return;
            kfxBlackBorderRemoval(acqsource, loadsettings, savechanges);
        }

        internal void EdgeEnhancement(DbAcqCommon.AcqSource acqsource, bool loadsettings, bool savechanges)
        {
            // Same pattern as Deskew, opening the edge enhancement dialog.
            int ret = KFX_NOTCONNECTED;
            if (acqsource.AcquistionType != DbAcqCommon.Types.AcquisitionType.ACQ_KOFAX)
            {
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_NotSupportedByAcquisitionType", "Operation is not supported by selected acquisition type."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            ret = kfxConnectToChannel(acqsource);
            if (ret <= KFX_NOTCONNECTED)
                return;
            kfxEdgeEnhancement(acqsource, loadsettings, savechanges);
        }

        internal void StreakRemoval(DbAcqCommon.AcqSource acqsource, bool loadsettings, bool savechanges)
        {
            // Same pattern as Deskew, opening the streak removal dialog.
            int ret = KFX_NOTCONNECTED;
            if (acqsource.AcquistionType != DbAcqCommon.Types.AcquisitionType.ACQ_KOFAX)
            {
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_NotSupportedByAcquisitionType", "Operation is not supported by selected acquisition type."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            ret = kfxConnectToChannel(acqsource);
            if (ret <= KFX_NOTCONNECTED)
                return;
            kfxStreakRemoval(acqsource, loadsettings, savechanges);
        }

        internal void LineRemoval(DbAcqCommon.AcqSource acqsource, bool loadsettings, bool savechanges)
        {
            // Same pattern as Deskew, opening the line removal dialog.
            int ret = KFX_NOTCONNECTED;
            if (acqsource.AcquistionType != DbAcqCommon.Types.AcquisitionType.ACQ_KOFAX)
            {
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_NotSupportedByAcquisitionType", "Operation is not supported by selected acquisition type."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            ret = kfxConnectToChannel(acqsource);
            if (ret <= KFX_NOTCONNECTED)
                return;
            kfxLineRemoval(acqsource, loadsettings, savechanges);
        }

        private string GetDbAcquireVersion()
        {
            // Version of the executing assembly, used in log lines and the sources dialog caption.
            System.Reflection.Assembly assembly = System.Reflection.Assembly.GetExecutingAssembly();
            return assembly.GetName().Version.ToString();
        }

        /// <summary>
        /// Performs a multi source image acquisition
        /// </summary>
        /// <param name="sourcesfolder">default path for image acquisition sources</param>
        /// <param name="sourcename">name of the source to use</param>
        /// <param name="duplex">true is duplex page is to be scanned if duplex cabable scanner specified</param>
        /// <param name="barcodes">affects barcode detection, looks for barcodes if true</param>
        /// <param name="singlepage">single scan if page scan, there are usually additional facilities for document scan</param>
        /// <param name="targetfolder">fully qualified target folder to generate images within</param>
        /// <param name="colorpermitted">flag determines if color acquiring has been permitted</param>
        /// <returns>returns acquired page status if images captured and errors detected, less than zero signifies errors</returns>
        public int ImageAcquire(string sourcesfolder, string sourcename, bool duplex, bool barcodes, bool singlepage, string targetfolder, bool colorpermitted, out List<Page> pages)
        {
            // The first assignment is replaced at once. pages receives the list built by the main
            // overload, and the return value is the outcome code that overload left behind: 4 for
            // four pages, or -1 after an abort.
            pages = new List<Page>();
            pages = ImageAcquire(sourcesfolder, sourcename, duplex, barcodes, singlepage, targetfolder, colorpermitted, false);
            return m_acquireerrorstatus;
        }
        /// <summary>
        /// Performs a multi source image acquisition
        /// </summary>
        /// <param name="sourcesfolder">default path for image acquisition sources</param>
        /// <param name="sourcename">name of the source to use</param>
        /// <param name="duplex">true is duplex page is to be scanned if duplex cabable scanner specified</param>
        /// <param name="barcodes">affects barcode detection, looks for barcodes if true</param>
        /// <param name="singlepage">single scan if page scan, there are usually additional facilities for document scan</param>
        /// <param name="targetfolder">fully qualified target folder to generate images within</param>
        /// <param name="colorpermitted">flag determines if color acquiring has been permitted</param>
        /// <param name="configure">flag to specify if configuration dialog to be edited first</param>
        /// <returns>returns acquired page status if images captured and errors detected, less than zero signifies errors</returns>
        public int ImageAcquire(string sourcesfolder, string sourcename, bool duplex, bool barcodes, bool singlepage, string targetfolder, bool colorpermitted, bool configure, out List<Page> pages)
        {
            // Same as the previous overload, but passes configure through.
            pages = new List<Page>();
            pages = ImageAcquire(sourcesfolder, sourcename, duplex, barcodes, singlepage, targetfolder, colorpermitted, configure);
            return m_acquireerrorstatus;
        }

        /// <summary>
        /// Performs a multi source image acquisition
        /// </summary>
        /// <param name="sourcesfolder">default path for image acquisition sources</param>
        /// <param name="sourcename">name of the source to use</param>
        /// <param name="duplex">true is duplex page is to be scanned if duplex cabable scanner specified</param>
        /// <param name="barcodes">affects barcode detection, looks for barcodes if true</param>
        /// <param name="singlepage">single scan if page scan, there are usually additional facilities for document scan</param>
        /// <param name="targetfolder">fully qualified target folder to generate images within</param>
        /// <param name="colorpermitted">flag determines if color acquiring has been permitted</param>
        /// <returns>returns list of acquired page file names</returns>
        public List<Page> ImageAcquire(string sourcesfolder, string sourcename, bool duplex, bool barcodes, bool singlepage, string targetfolder, bool colorpermitted)
        {
            // Returns only the pages; the outcome can be read afterwards through LastErrorMessgage
            // or the out overloads.
            return ImageAcquire(sourcesfolder, sourcename, duplex, barcodes, singlepage, targetfolder, colorpermitted, false);
        }

        /// <summary>
        /// Performs a multi source image acquisition
        /// </summary>
        /// <param name="sourcesfolder">default path for image acquisition sources</param>
        /// <param name="sourcename">name of the source to use</param>
        /// <param name="duplex">true is duplex page is to be scanned if duplex cabable scanner specified</param>
        /// <param name="barcodes">affects barcode detection, looks for barcodes if true</param>
        /// <param name="singlepage">single scan if page scan, there are usually additional facilities for document scan</param>
        /// <param name="targetfolder">fully qualified target folder to generate images within</param>
        /// <param name="colorpermitted">flag determines if color acquiring has been permitted</param>
        /// <param name="configure">flag to specify if configuration dialog to be edited first</param>
        /// <returns>returns list of acquired page file names</returns>
        public List<Page> ImageAcquire(string sourcesfolder, string sourcename, bool duplex, bool barcodes, bool singlepage, string targetfolder, bool colorpermitted, bool configure)
        {
            // Resets the outcome, refuses if busy, then resolves the source and runs the internal
            // ImageAcquire with configure as cache mode and the dialog shown. With configure set,
            // cached settings survive unless the source name differs from the previous run.
            // Without it, cached settings are dropped only when marked dirty.
            string errormessage = "";
			List<Page> pagenames = new List<Page>();
			
            // Reset before the busy check, so a refused call reports 0 with an empty list.
            m_acquireerrorstatus = YET_TO_ACQUIRE;
            m_acquireerrorstatusmsg = "";

            if (IsBusy())
                return pagenames;
            DbAcqCommon.Globals.LogEventMessage("DbAcquire Version " + GetDbAcquireVersion());
            DbAcqCommon.Globals.LogEventMessage("Started ImageAcquire on " + sourcename + " sources folder:" + sourcesfolder + " target folder:" + targetfolder);
            // Held until the end of the call so DeviceBusy reports busy during event-driven
            // scanning.
            m_deviceprocessing = true;

			DbAcqCommon.Globals.AppendTrailingDirSeparators(ref sourcesfolder);
			DbAcqCommon.Globals.AppendTrailingDirSeparators(ref targetfolder);
            m_sourcesfolder = sourcesfolder;
            DbAcqCommon.AcqSource acqsource = ConnectToSource(sourcesfolder, sourcename);
            if (acqsource != null)
            {
                bool fimpstatus = acqsource.FileImport;

                if (configure)
                {
                    if (m_acqsource != null)
                    {
                        // Names compare ignoring case. Switching to another source discards the
                        // settings cached for the previous one.
                        if (m_acqsource.Name.ToUpper() != sourcename.ToUpper())
                        {
                            ResetAcquisitionCache();
                        }
                    }
                }
                else if (m_devicesettingsdirty)
                    ResetAcquisitionCache();

                // Stored before acquisition, because page-end, batch-start and import code read
                // it.
                m_acqsource = acqsource;

                // configure also serves as cachemode, and showdialog is always true here, so in
                // configure mode the acquisition configuration dialog is shown first.
                pagenames = ImageAcquire(acqsource, duplex, barcodes, singlepage, targetfolder, colorpermitted, configure, true);
                // The internal run may set FileImport from the source type or channel; a change is
                // written back to ScanSource.xml.
                if (fimpstatus != acqsource.FileImport)
                    acqsource.SaveXML(acqsource.Folder + "ScanSource.xml", ref errormessage);
            }
			// Only a run that recorded no abort or error gets the page count. Three pages give 3,
			// while an aborted run keeps -1 even if some pages were captured.
			if (m_acquireerrorstatus == YET_TO_ACQUIRE)
				m_acquireerrorstatus = pagenames.Count;
            m_deviceprocessing = false;
            DbAcqCommon.Globals.LogEventMessage("Finished ImageAcquire");
			
			return pagenames;
        }

        private void SepModuleDetectBarcodes(DbAcqCommon.BIBarcodeProps bibarcodeprops, DbAcqCommon.AbFrBarcodeProps abfrbarcodeprops)
        {
            // Runs after capture for each page side that has a file, is not discarded, and was not
            // already read during capture. The back side is read only when the reverse-side
            // setting is on. The progress form appears only when the first such side is found, and
            // it advances once per page.
            ScanningDoEvents();

            int ixpage = 0;

            frmdbacProgress frmbarcodesprog = new frmdbacProgress(frmdbacProgress.ProgressMode.PROG_BARCODES);
            frmbarcodesprog.Caption = MessageFactory.GetString("DbAcquire_Progress_Barcode_Title", "Retrieving barcode data");
            frmbarcodesprog.MinValue = 0;
            // Maximum is the page count, matching the one UpdateProgress call per page below.
            frmbarcodesprog.MaxValue = m_pages.Count;
            frmbarcodesprog.Value = 0;

            bool frmbarcodeprogshown = false;

            // One BI barcode form is reused for every image of this pass.
            BlackIceBarcodes.frmBarcodes frmbibarcodes = new BlackIceBarcodes.frmBarcodes();
            foreach (Page pg in m_pages)
            {
                if (!pg.FrontDiscarded && !String.IsNullOrEmpty(pg.FrontFileName) && !(pg.FrontBarcoded))
                {
                    if (!frmbarcodeprogshown)
                    {
                        frmbarcodesprog.Show();
                        Application.DoEvents();
                        frmbarcodeprogshown = true;
                        Application.DoEvents();
                    }
                    SepModuleGetBarcodeData(pg.FrontFileName, bibarcodeprops, frmbibarcodes, abfrbarcodeprops, pg.FrontBarcodes);
                }
                if (!pg.BackDiscarded && !String.IsNullOrEmpty(pg.BackFileName) && !(pg.BackBarcoded))
                {
                    if (!frmbarcodeprogshown)
                    {
                        frmbarcodesprog.Show();
                        Application.DoEvents();
                        frmbarcodeprogshown = true;
                        Application.DoEvents();
                    }
                    if (SepModuleBarcodeReverseSide())
                    {
                        SepModuleGetBarcodeData(pg.BackFileName, bibarcodeprops, frmbibarcodes, abfrbarcodeprops, pg.BackBarcodes);
                    }
                }
                ixpage++;
                frmbarcodesprog.UpdateProgress(ixpage);
                Application.DoEvents();
            }
            if (frmbarcodeprogshown)
                frmbarcodesprog.Close();
            frmbibarcodes = null;
        }

        private void twBIGetBarcodes(DbTWAIN.frmTWAIN frmbibarcodes, List<Barcode> barcodes)
        {
            // Converts the BI results kept by the TWAIN form into Barcode objects. Values, types,
            // left and top are parallel arrays read at the same index.
            int dcnt = 0;
            foreach (string str in frmbibarcodes.BIFoundBarValue)
            {
                Barcode barcode = new Barcode();
                barcode.RecognitionSource = DbAcqCommon.Types.BarcodeDetectSource.BC_BIADVANCEDGEAR;
                barcode.Value = str;
                barcode.Type = frmbibarcodes.BIFoundBarType[dcnt];
                barcode.Left = frmbibarcodes.BIFoundBarLeft[dcnt];
                barcode.Top = frmbibarcodes.BIFoundBarTop[dcnt];
                barcodes.Add(barcode);
                dcnt++;
            }
        }

        private void BIGetBarcodes(BlackIceBarcodes.frmBarcodes frmbibarcodes, List<Barcode> barcodes)
        {
            // Same conversion for the standalone BI form's parallel result arrays.
            int dcnt = 0;
            foreach (string str in frmbibarcodes.BarValue)
            {
                Barcode barcode = new Barcode();
                barcode.RecognitionSource = DbAcqCommon.Types.BarcodeDetectSource.BC_BIADVANCEDGEAR;
                barcode.Value = str;
                barcode.Type = frmbibarcodes.BarType[dcnt];
                barcode.Left = frmbibarcodes.BarLeft[dcnt];
                barcode.Top = frmbibarcodes.BarTop[dcnt];
                barcodes.Add(barcode);
                dcnt++;
            }
        }

        private List<Page> AssemblePages(ref List<Page> objpages)
        {
            // Adds a Copy of each page in m_pages to objpages, so the caller's list survives the
            // m_pages.Clear that follows.
            foreach (Page mpage in m_pages)
            {
                Page opage = mpage.Copy();
                objpages.Add(opage);
            }
            return objpages;
        }

        private void SepModuleLoadBarcodeProps(DbAcqCommon.AcqSource acqsource, bool cachemode)
        {
            // Loads settings of the enabled barcode module, AbFr first and otherwise BI, into the
            // cached fields. In cache mode an already loaded object is kept; otherwise the XML
            // file is re-read. SepModuleBarcodeEnabled and SepModuleBarcodeReverseSide depend on
            // this having run for the module in use.
            string errormessage = "";
            if (AbFrEnabled())
            {
                if (!cachemode || (m_abfrbarcodeprops == null))
                {
                    m_abfrbarcodeprops = new DbAcqCommon.AbFrBarcodeProps();
                    m_abfrbarcodeprops.LoadXML(acqsource.Folder + "AbFrBarcodes.xml", ref errormessage);
                }
            }
            else
            {
                if (!cachemode || (m_bibarcodeprops == null))
                {
                    m_bibarcodeprops = new DbAcqCommon.BIBarcodeProps();
                    m_bibarcodeprops.LoadXML(acqsource.Folder + "BIBarcodes.xml", ref errormessage);
                }
            }
        }

        internal List<Page> ImageAcquire(DbAcqCommon.AcqSource acqsource, bool duplex, bool barcodes, bool singlepage, string targetfolder, bool colorpermitted, bool cachemode, bool showdialog)
        {
            // Runs one acquisition. It checks or creates the target folder, dispatches on
            // acquisition type, and runs the separate barcode pass when enabled and requested. It
            // then returns copies of the collected pages and appends them to Acquired.log in the
            // target folder. An empty target folder, or one that cannot be created, returns an
            // empty list after a message.
            bool kfxstart = false;
			
			// Pages from a previous run are discarded so this run's list starts empty.
			m_pages.Clear();
            List<Page> pagenames = new List<Page>();

            if (String.IsNullOrEmpty(targetfolder))
            {
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_ScanSourcePropertyAccess", "Unable to access scan source properties"), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return pagenames;
            }

            // Stored for axKScan1_PageEnd, which builds output names from it.
            m_scantargetfolder = targetfolder;
            if (!System.IO.Directory.Exists(targetfolder))
            {
                try
                {
                    System.IO.Directory.CreateDirectory(targetfolder);
                }
                catch (Exception ex)
                {
					DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                    MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_FailedToCreateTargetDir", "Unable to create acquisition target folder"), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return pagenames;
                }
            }

            if (acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQ_KOFAX)
            {
                kfxstart = kfxImageAcquire(acqsource, duplex, barcodes, singlepage, targetfolder, colorpermitted, cachemode, showdialog);
                // A capable image processing control finds barcodes while pages are captured;
                // otherwise the separate module reads them after capture.
                if (!kfxBarcodeCapable())
                {
                    SepModuleLoadBarcodeProps(acqsource, cachemode);
                    if (SepModuleBarcodeEnabled() && barcodes)
                        SepModuleDetectBarcodes(m_bibarcodeprops, m_abfrbarcodeprops);
                }
            }
            else if (acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQ_TWAIN)
            {
                SepModuleLoadBarcodeProps(acqsource, cachemode);
                kfxstart = twnImageAcquire(acqsource, ref m_twainprops, ref m_bibarcodeprops, ref m_abfrbarcodeprops, duplex, barcodes, singlepage, targetfolder, colorpermitted, cachemode, showdialog);
                // TWAIN sources are never file import; the caller saves ScanSource.xml if this
                // changes the flag.
                acqsource.FileImport = false;

                if (SepModuleBarcodeEnabled() && barcodes)
                    SepModuleDetectBarcodes(m_bibarcodeprops, m_abfrbarcodeprops);
            }
            else if (acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQ_FILEIMPORT)
            {
                // File import sources keep the flag set so ScanSource.xml reflects it.
                acqsource.FileImport = true;
                SepModuleLoadBarcodeProps(acqsource, cachemode);
                kfxstart = fimpImageFileImport(acqsource, ref m_fimpprops, m_bibarcodeprops, m_abfrbarcodeprops, duplex, barcodes, singlepage, targetfolder, colorpermitted, cachemode, showdialog);

                if (SepModuleBarcodeEnabled() && barcodes)
                    SepModuleDetectBarcodes(m_bibarcodeprops, m_abfrbarcodeprops);
            }

            // Copies the pages out before m_pages is cleared below.
            AssemblePages(ref pagenames);
            // Appended, never overwritten, so the log accumulates every run made into this folder.
            LogAcquiredPages(targetfolder + "Acquired.log");
			// Cleared so pages are not held between runs.
			m_pages.Clear();

            return pagenames;
        }

		internal void StorageFormat(DbAcqCommon.AcqSource acqsource, bool colorpermitted, bool loadsettings, bool savechanges)
        {
            // Only kfx sources have a storage format dialog; it opens after the channel is
            // connected.
            int ret = KFX_NOTCONNECTED;
            if (acqsource.AcquistionType != DbAcqCommon.Types.AcquisitionType.ACQ_KOFAX)
            {
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_NotSupportedByAcquisitionType", "Operation is not supported by selected acquisition type."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            ret = kfxConnectToChannel(acqsource);
            if (ret <= KFX_NOTCONNECTED)
                return;
            kfxStorageFormat(acqsource, colorpermitted, loadsettings, savechanges);
        }

        internal DbAcqCommon.AcqSource ConnectToSource(string sourcename)
        {
            // Uses the folder from the last public call.
            return ConnectToSource(m_sourcesfolder, sourcename);
        }

        private DbAcqCommon.AcqSource ConnectToSource(string sourcesfolder, string sourcename)
        {
            // Wraps FindAcquisitionSource with a user message when no source matches.
            DbAcqCommon.AcqSource acqsource = FindAcquisitionSource(sourcesfolder, sourcename);
            if (acqsource == null)
            {
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_ScanSourcePropertyAccess", "Unable to access scan source properties"), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return null;
            }
            return acqsource;
        }

        internal int GetAcquisitionSourceOccurences(string prefix)
        {
            // Uses the folder from the last public call.
            return GetAcquisitionSourceOccurences(m_sourcesfolder, prefix);
        }

        internal int GetAcquisitionSourceOccurences(string sourcesfolder, string prefix)
        {
            // Returns the highest n among sources named prefix followed by (n), comparing the
            // prefix ignoring case. For prefix Scanner and sources Scanner(2), scanner(5) and
            // Scanner, the result is 5. With no match, or on a listing error, the result is 0.
            string[] scansourcedirs = null;
            DbAcqCommon.AcqSource acqsource;
            string errormessage = "";
            int value = 0;
            int sourcelen = 0;
            int prefixlen = 0;

            try
            {
                scansourcedirs = Directory.GetDirectories(sourcesfolder);

                foreach (string scansourcedir in scansourcedirs)
                {
                    string scansourcexml = scansourcedir + "\\ScanSource.xml";
                    if (File.Exists(scansourcexml))
                    {
                        acqsource = new DbAcqCommon.AcqSource();
                        if (acqsource.LoadXML(scansourcexml, ref errormessage))
                        {
                            sourcelen = acqsource.Name.Length;
                            prefixlen = prefix.Length;

                            // The name must be at least three characters longer than the prefix,
                            // the shortest form being (n). A prefix of length 7 needs a name of
                            // length 10 or more.
                            if (prefixlen > sourcelen - 3) //minimum length (x)
                                continue;

                            if (prefix.Substring(0, prefixlen).ToUpper() != acqsource.Name.Substring(0, prefixlen).ToUpper())
                                continue;

                            string remainder = acqsource.Name.Substring(prefixlen);
                            // The rest must be wrapped in parentheses; Scanner (3), with a space,
                            // fails this test.
                            if (remainder[0] =='(' && remainder[remainder.Length - 1] == ')')
                            {
                                string strvalue = remainder.Substring(1, remainder.Length - 2);
                                Int32 val = 0;
                                if (Int32.TryParse(strvalue, out val))
                                {
                                    if (val > value)
                                        value = val;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                DbAcqCommon.Globals.LogErrorMessage(ex.ToString());					
                return 0;
            }
            return value;
        }

        internal DbAcqCommon.AcqSource FindAcquisitionSource(string sourcename)
        {
            return FindAcquisitionSource(m_sourcesfolder, sourcename);
        }

        internal DbAcqCommon.AcqSource FindAcquisitionSource(string sourcesfolder, string sourcename)
        {
            // Returns the first subfolder whose ScanSource.xml loads and whose Name equals
            // sourcename ignoring case, with Folder set to that subfolder plus a trailing
            // separator. Returns null when nothing matches or the listing fails. Duplicate names
            // resolve to whichever folder GetDirectories lists first.
            string[] scansourcedirs = null;
            DbAcqCommon.AcqSource acqsource;
            string errormessage = "";

            try
            {
                scansourcedirs = Directory.GetDirectories(sourcesfolder);

                foreach (string scansourcedir in scansourcedirs)
                {
                    string scansourcexml = scansourcedir + "\\ScanSource.xml";
                    if (File.Exists(scansourcexml))
                    {
                        acqsource = new DbAcqCommon.AcqSource();
                        if (acqsource.LoadXML(scansourcexml, ref errormessage))
                        {
                            if (acqsource.Name.ToUpper() == sourcename.ToUpper())
                            {
                                string sa = scansourcedir;
                                DbAcqCommon.Globals.AppendTrailingDirSeparators(ref sa);
                                acqsource.Folder = sa;
                                return acqsource;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
            }
            return null;
        }

        private bool UseProgressDialog(DbAcqCommon.AcqSource acqsource)
        {
            // TRUE or 1 (any case for TRUE) forces the progress form, and FALSE or 0 hides it. Any
            // other value, such as an empty one, shows it only for file import sources.
            if (acqsource.ProgressDisplay.ToUpper() == "TRUE" || acqsource.ProgressDisplay == "1")
                return true;
            if (acqsource.ProgressDisplay.ToUpper() == "FALSE" || acqsource.ProgressDisplay == "0")
                return false;

            if (acqsource.FileImport)
                return true;
            else
                return false;
        }

        private int NextFileIndex(string folder)
        {
            // Returns one more than the largest n among image files named PGn in folder. For
            // PG0003.tif, PG0010.jpg and PG0011.txt it returns 11, because txt is not a listed
            // image type. An empty folder gives 1, and so does one that cannot be listed. Runs
            // before capture so new files do not reuse an existing number.
            string[] filenames;
            int fidx = 0;

            try
            {
                filenames = Directory.GetFiles(folder, "*.*");
            }
            catch (Exception ex)
            {
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                return 1;
            }

            foreach (String fname in filenames)
            {
                int fileindex = fname.LastIndexOfAny(new char[] { '\\', '/' });
                // Names without a separator, or ending in one, are skipped so the Substring calls
                // stay in range.
                if ((fileindex <= 0) || (fileindex == (fname.Length - 1)))
                    continue;

                string filename = fname.Substring(fileindex + 1);
                int extnindex = filename.LastIndexOf(".");
                // Names without an extension, or starting or ending with the dot, are ignored.
                if ((extnindex <= 0) || (extnindex == (filename.Length - 1)))
                    continue;
                string extn = filename.Substring(extnindex + 1);
                string outfilename = filename.Substring(0, extnindex);
                if (extn.ToUpper() != "TIF" && extn.ToUpper() != "TIFF" && extn.ToUpper() != "JPG" && extn.ToUpper() != "PDF" && extn.ToUpper() != "GIF" &&
                    extn.ToUpper() != "BMP" && extn.ToUpper() != "PCX" && extn.ToUpper() != "PNG")
                    continue;

                // PG alone, or a shorter name, has no number and is ignored.
                if (outfilename.Length <= 2)
                    continue;
                if (outfilename.Substring(0, 2).ToUpper() != "PG")
                    continue;

                string remainder = outfilename.Substring(2);
                int val = 0;
                if (Int32.TryParse(remainder, out val))
                {
                    if (val > fidx)
                        fidx = val;
                }
            }
            return fidx + 1;
        }

        private string[] GetFileImportsFromSpecifiedFolder(string batchsourcedir, bool bsingleselect, string title, DbAcqCommon.Types.ImageFormat format)
        {
            // Lists files whose extension starts with .TIF or .JPG depending on the format, so
            // .tif and .tiff both match the TIF case. Results are sorted by name ignoring case,
            // which fixes the import order. A missing folder, no matching file, or a listing error
            // each show a message and return null.
            string[] filterfiles = null;
            string filterextn = "";

            if (!System.IO.Directory.Exists(batchsourcedir))
            {
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_FileImportSourceDirDoesNotExist", "File import source directory does not exist"), title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return null;
            }
            // Any other format leaves the filter empty, and StartsWith of an empty string is true
            // for every file.
            if (format == DbAcqCommon.Types.ImageFormat.IM_TIF)
                filterextn = ".TIF";
            if (format == DbAcqCommon.Types.ImageFormat.IM_JPG)
                filterextn = ".JPG";
            try
            {
                filterfiles = Array.FindAll(System.IO.Directory.GetFiles(batchsourcedir), f => Path.GetExtension(f).ToUpper().StartsWith(filterextn));
                // Ordinal order compares character by character, so PG10.tif sorts before PG2.tif.
                Array.Sort(filterfiles, StringComparer.OrdinalIgnoreCase);
                if (filterfiles.Length == 0)
                {
                    string errstr = "";
                    if (format == DbAcqCommon.Types.ImageFormat.IM_JPG)
                        errstr = MessageFactory.GetString("DbAcquire_Err_NoJPGsAvailable", "Currently unable to find any JPG images to acquire.");
                    else
                        errstr = MessageFactory.GetString("DbAcquire_Err_NoTIFsAvailable", "Currently unable to find any TIFF images to acquire.");
                    MessageBox.Show(errstr, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return null;
                }
            }
            catch (Exception ex)
            {
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                MessageBox.Show(string.Format(MessageFactory.GetString("DbAcquire_Err_FailedToRetrieveOnExtn", "Failed to retrieve files for extension {0}"), filterextn), title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return null;
            }
            return filterfiles;
        }

        private string[] GetFileImportsCommonDialog(bool bsingleselect, string title, DbAcqCommon.Types.ImageFormat format)
        {
            // Lets the user pick files filtered to the expected format, starting in the folder
            // remembered in the user's registry settings. Returns null on cancel, on an empty
            // selection, or when any chosen file has the wrong extension. On success the folder of
            // the first chosen file becomes the new remembered default.
            string filter = "";
            string filename = "";
            int fileindex = 0;
            string directory = "";

            if (format == DbAcqCommon.Types.ImageFormat.IM_TIF)
                filter = "TIFF (*.tif)|*.tif;*.tiff";
            else
                filter = "JPEG (*.jpg)|*.jpg";
            openFileDialog1.Title = title;
            openFileDialog1.FileName = "";
            openFileDialog1.Filter = filter;
            openFileDialog1.FilterIndex = 0;
            openFileDialog1.InitialDirectory = DbAcqCommon.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbAcquire\\Settings", "fileimportdefaultdir", "");
            // Callers pass !singlepage, so batch runs can select several files and single-page
            // runs one.
            openFileDialog1.Multiselect = bsingleselect;
            if (openFileDialog1.ShowDialog() == DialogResult.Cancel)
                return null;
            if (openFileDialog1.FileNames.Length == 0)
            {
                MessageBox.Show("No files have been selected", title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return null;
            }
            if (IllegalFileFormatsFound(openFileDialog1.FileNames, format))
            {
                if (format == DbAcqCommon.Types.ImageFormat.IM_JPG)
                    MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_ColorRequiresJPG", "Illegal file extension specified, colour format requires JPG compression"), title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                else
                    MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_ColorRequiresTIF", "Illegal file extension specified, BW format requires TIF compression"), title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return null;
            }
            filename = openFileDialog1.FileNames[0];
            fileindex = filename.LastIndexOfAny(new char[] { '\\', '/' });
            directory = "";
            // A path whose only separator is at position 0 is not remembered as a default folder.
            if (fileindex > 0)
            {
                directory = filename.Substring(0, fileindex);
                DbAcqCommon.RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbAcquire\\Settings", "fileimportdefaultdir", directory);
            }
            return (openFileDialog1.FileNames);
        }
        private bool IllegalFileFormatsFound(string[] filenames, DbAcqCommon.Types.ImageFormat expectedformat)
        {
            // JPG format accepts only .jpg; any other format accepts .tif and .tiff. One wrong
            // file rejects the whole selection.
            string extn = "";

            bool found = false;

            if (expectedformat == DbAcqCommon.Types.ImageFormat.IM_JPG)
                found = IllegalFileFormatsFoundColor(filenames, extn);
            else
                found = IllegalFileFormatsFoundBW(filenames, extn);
            return found;
        }

        private bool IllegalFileFormatsFoundBW(string[] filenames, string strextn)
        {
            foreach (string fname in filenames)
            {
                if ((Path.GetExtension(fname).ToUpper() != ".TIF") && (Path.GetExtension(fname).ToUpper() != ".TIFF"))
                    return true;
            }
            return false;
        }
        private bool IllegalFileFormatsFoundColor(string[] filenames, string strextn)
        {
            foreach (string fname in filenames)
            {
                if ((Path.GetExtension(fname).ToUpper() != ".JPG"))
                    return true;
            }
            return false;
        }
        #endregion

        #region Kofax connectivity methods
        internal bool KfxLoaded()
        {
            // Loads the controls if needed and tells the user which one is missing; connection
            // calls use it before any device action.
            kfxLoadControls();
            if (axKScan1 == null)
            {
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_Kofax_AcquisitionNotAvailable", "Kofax image acquisition is not available"), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return false;
            }
            if (axKImgp1 == null)
            {
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_Kofax_ProcessingNotAvailable", "Kofax image processing is not available"), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return false;
            }
            return true;
        }

        internal bool KfxAvailable()
        {
            // Silent version of KfxLoaded, for callers that only need to know whether kfx can be
            // offered.
            kfxLoadControls();
            if (axKImgp1 == null)
                return false;
            if (axKScan1 == null)
                return false;
            return true;
        }

        private bool kfxRuntimeAvailable()
        {
            // Checks that the in-process server file registered under each of two class IDs exists
            // on disk; the controls are created only if both are present.
            string kdrpath = DbAcqCommon.RegEdit.GetSetting("HKEY_CLASSES_ROOT\\CLSID\\{84BCAF04-5BB5-11CF-96D7-00AA004A32FB}\\InprocServer32", "", "");
            string kifpath;
            if (!System.IO.File.Exists(kdrpath))
            {
                return false;
            }
            kifpath = DbAcqCommon.RegEdit.GetSetting("HKEY_CLASSES_ROOT\\CLSID\\{FACE0300-0008-11CF-AFBE-00AA006B77CB}\\InprocServer32", "", "");
            if (!System.IO.File.Exists(kifpath))
            {
                return false;
            }
            return true;
        }

        private bool kfxLoadControls()
        {
            // Creates the controls once and keeps them, so later calls return true at once. The
            // frmKfxLic instance supplies both controls. Events are attached only on this first
            // success, so each handler is attached once.
            if (axKImgp1 != null && axKScan1 != null)
            {
                return true;
            }

            if (!kfxRuntimeAvailable())
            {
                // Both fields are cleared together, so KfxAvailable and KfxLoaded never see one
                // control without the other.
                axKImgp1 = null;
                axKScan1 = null;
                return false;
            }

            frmKfxLic licen = new frmKfxLic();
            if (licen.axKScan1 == null || licen.axKImgp1 == null)
            {
                axKImgp1 = null;
                axKScan1 = null;
                return false;
            }
            axKScan1 = licen.axKScan1;
            axKImgp1 = licen.axKImgp1;

            axKScan1.Idle += new System.EventHandler(this.axKScan1_Idle);
            axKScan1.PageEnd += new System.EventHandler(this.axKScan1_PageEnd);
            axKScan1.ErrorEvent += new AxKScanLib._DKScanEvents_ErrorEventHandler(this.axKScan1_ErrorEvent);
            axKScan1.BatchEnd += new System.EventHandler(this.axKScan1_BatchEnd);
            axKScan1.BatchStart += new System.EventHandler(this.axKScan1_BatchStart);
            axKScan1.PageStart += new System.EventHandler(this.axKScan1_PageStart);
            return true;
        }

        private void kfxStreakRemoval(DbAcqCommon.AcqSource acqsource, bool bloadsettings, bool bsavechanges)
        {
            // Loads the source's INI settings when asked, opens the streak dialog, and saves the
            // INI only when opening the dialog raised no error. The next six methods repeat this
            // flow for their own dialog.
            bool ret;

            if (bloadsettings)
                kfxLoadSettings(acqsource);
            ret = kfxImageProcOpenDialog(KimgpLib.enumActiveDialog.KF_DIALOG_STREAK);
            if (!ret)
                return;
            if (bsavechanges)
                kfxSaveSettings(acqsource);
        }

        private void kfxLineRemoval(DbAcqCommon.AcqSource acqsource, bool bloadsettings, bool bsavechanges)
        {
            bool ret;

            if (bloadsettings)
                kfxLoadSettings(acqsource);
            ret = kfxImageProcOpenDialog(KimgpLib.enumActiveDialog.KF_DIALOG_LINEREMOVAL);
            if (!ret)
                return;
            if (bsavechanges)
                kfxSaveSettings(acqsource);
        }

        private void kfxEdgeEnhancement(DbAcqCommon.AcqSource acqsource, bool bloadsettings, bool bsavechanges)
        {
            bool ret;

            if (bloadsettings)
                kfxLoadSettings(acqsource);
            ret = kfxImageProcOpenDialog(KimgpLib.enumActiveDialog.KF_DIALOG_EDGEENHANCE);
            if (!ret)
                return;
            if (bsavechanges)
                kfxSaveSettings(acqsource);
        }

        private void kfxBlackBorderRemoval(DbAcqCommon.AcqSource acqsource, bool bloadsettings, bool bsavechanges)
        {
            bool ret;

            if (bloadsettings)
                kfxLoadSettings(acqsource);
            ret = kfxImageProcOpenDialog(KimgpLib.enumActiveDialog.KF_DIALOG_BORDERREMOVE);
            if (!ret)
                return;
            if (bsavechanges)
                kfxSaveSettings(acqsource);
        }

        private void kfxDespeckle(DbAcqCommon.AcqSource acqsource, bool bloadsettings, bool bsavechanges)
        {
            bool ret;

            if (bloadsettings)
                kfxLoadSettings(acqsource);
            ret = kfxImageProcOpenDialog(KimgpLib.enumActiveDialog.KF_DIALOG_DESPECKLE);
            if (!ret)
                return;
            if (bsavechanges)
                kfxSaveSettings(acqsource);
        }

        private void kfxDeshade(DbAcqCommon.AcqSource acqsource, bool bloadsettings, bool bsavechanges)
        {
            bool ret;

            if (bloadsettings)
                kfxLoadSettings(acqsource);
            ret = kfxImageProcOpenDialog(KimgpLib.enumActiveDialog.KF_DIALOG_DESHADE);
            if (!ret)
                return;
            if (bsavechanges)
                kfxSaveSettings(acqsource);
        }

        private void kfxDeskew(DbAcqCommon.AcqSource acqsource, bool bloadsettings, bool bsavechanges)
        {
            bool ret;

            if (bloadsettings)
                kfxLoadSettings(acqsource);
            ret = kfxImageProcOpenDialog(KimgpLib.enumActiveDialog.KF_DIALOG_DESKEW);
            if (!ret)
                return;
            if (bsavechanges)
                kfxSaveSettings(acqsource);
        }

        private void kfxBarcodes(DbAcqCommon.AcqSource acqsource, bool bloadsettings, bool bsavechanges)
        {
            // Same flow as kfxStreakRemoval, opening the control's barcode dialog.
            bool ret;

            if (bloadsettings)
                kfxLoadSettings(acqsource);

            ret = kfxImageProcOpenDialog(KimgpLib.enumActiveDialog.KF_DIALOG_BARCODE);
            if (!ret)
                return;
            if (bsavechanges)
                kfxSaveSettings(acqsource);
        }

        internal int kfxConnectToChannel(DbAcqCommon.AcqSource acqsource)
        {
            // Loads the controls, looks for the channel among scan and file-import channels, and
            // sets FileImport by where it was found. The device is reset and reserved only when
            // nothing is reserved or another alias is; a reserved matching channel is reused as it
            // is. Returns 1 on success, 0 when not loaded or the channel is missing, and -1 when a
            // device action failed.
            bool source_fileimport = false;

            if (!KfxLoaded())
                return KFX_NOTCONNECTED;

            // The image processing control's dispatch is handed to the scanner control before any
            // other device action.
            axKScan1.ImageProcCtl = axKImgp1.Dispatch;

            if (!kfxChannelValid(acqsource.KofaxChannelName, ref source_fileimport))
            {
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_Kofax_ChannelNotFoundReconfigure", "Specified Kofax channel was not found, please re-configure source"), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return KFX_NOTCONNECTED;
            }
            acqsource.FileImport = source_fileimport;

            if (!axKScan1.DeviceReserved || (acqsource.KofaxChannelName.ToUpper() != axKScan1.DeviceAlias.ToUpper()))
            {
                // A different channel is reserved, so it is released before the alias changes.
                if (axKScan1.DeviceReserved)
                {
                    if (!kfxAction(KScanLib.enumAction.KS_RSRVRELEASE))
                        return KFX_DEVICEERROR;
                }
                axKScan1.DeviceAlias = acqsource.KofaxChannelName;
                if (!source_fileimport)
                    axKScan1.ActiveDevice = KScanLib.enumActiveDevice.KS_SCAN;
                else
                    axKScan1.ActiveDevice = KScanLib.enumActiveDevice.KS_FILEIMPORT;
                // Reset and reserve come after the alias and active device are set, so they act on
                // the new channel.
                if (!kfxAction(KScanLib.enumAction.KS_RESET))
                    return KFX_DEVICEERROR;
                if (!kfxAction(KScanLib.enumAction.KS_RSRVACQUIRE))
                    return KFX_DEVICEERROR;
            }
            return KFX_DEVICESUCCESS;
        }

        private bool kfxIOFilterCap(string extn)
        {
            // Walks the storage filter names from index 1 until an empty name, returning true when
            // one equals JPG ignoring case. A query exception is logged and counts as not found.
            short ftrindex = 1;
            string ftrname = "";

            try
            {
                ftrname = axKScan1.get_IOStgFltCap(ftrindex);
            }
            catch (System.Exception ex)
            {
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                return false;
            }

            do
            {
                if (ftrname.ToUpper() == "JPG")
                {
                    return true;
                }

                ftrindex++;
                try
                {
                    ftrname = axKScan1.get_IOStgFltCap(ftrindex);
                }
                catch (System.Exception ex)
                {
					DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                    return false;
                }
            }
            while(ftrname != "");

            return false;
        }

        private bool kfxImageFileImport(DbAcqCommon.AcqSource acqsource, bool duplex, bool barcodes, bool singlepage, string targetfolder, bool colorpermitted, bool configure)
        {
			// kfx file import. Forces the output format to match m_kfxcolormode: bitonal becomes
			// TIFF with G4, and 256 colour becomes JPG. It picks source files from the configured
			// folder or a file dialog, then starts acquisition, with PageStart feeding files and
			// PageEnd recording pages. After a non-configure run that changed the format, the
			// barcode flag is restored and the settings are saved.
			DbAcqCommon.Globals.LogEventMessage("Executing Kofax file import");
            m_fimpfileindex = 0;
            DbAcqCommon.Types.ImageFormat ImageFormatType;
            bool barcodecvalue = false, barcodeadjusted = false, colorpermittedatts = false;
            string fiscanfilepath = acqsource.FileImportSource;
            DialogResult dlgres;
            m_ignorepaperout = false;

            // Detection that is on is set to the request, and its old value is kept for restoring.
            // Detection that is off stays off whatever was requested.
            if (axKImgp1.BarcodeCap)
            {
                if (axKImgp1.Barcode)
                {
                    barcodecvalue = axKImgp1.Barcode;
                    axKImgp1.Barcode = barcodes;
                    barcodeadjusted = true;
                }
            }

            // Colour is not permitted: the user can stop, or continue with bitonal TIFF G4.
            if (!colorpermitted)
            {
                if (m_kfxcolormode != KScanLib.enumContants.KS_BITONAL)
                {
                    dlgres = MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_ColorScanNotPermitted", "You are not permitted to scan in colour.\r\nDo you wish to continue to scan in black and white?"), errortitle, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);
                    if (dlgres == DialogResult.No)
                        return false; //user can select not continue
                    m_kfxcolormode = KScanLib.enumContants.KS_BITONAL;
                    axKScan1.IOStgFlt = "TIFF";
                    axKScan1.IOCompression = (int)KScanLib.enumKGCompression.KF_G42D;
                    colorpermittedatts = true;
                }
            }

            // Colour output must be JPG; the user is asked before the format changes.
            if (m_kfxcolormode == KScanLib.enumContants.KS_256COLOR)
            {
                if (axKScan1.IOStgFlt != "JPG")
                {
                    if (!kfxIOFilterCap("JPG") && ((axKScan1.IOCompressionCap & (int)KScanLib.enumKGCompression.KF_G4COLORJPEG) != 0))
                    {
                        MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_DeviceJPGUnsupportedForColor", "Color documents must be scanned to jpeg format.\r\nDevice does not support jpeg."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        return false;
                    }
                    dlgres = MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_ColorRequiresJPGFormat", "Color documents must be scanned to jpeg format.\r\nDo you wish to continue?"), errortitle, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);
                    if (dlgres == DialogResult.No)
                        return false; //user can select not continue
                    axKScan1.IOStgFlt = "JPG";
                    axKScan1.IOCompression = (int)KScanLib.enumKGCompression.KF_G4COLORJPEG;
                    colorpermittedatts = true;
                }
            }
            if (m_kfxcolormode == KScanLib.enumContants.KS_BITONAL)
            {
                if (axKScan1.IOStgFlt != "TIFF")
                {
                    dlgres = MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_BWRequiresTIFFormat", "Black and white documents must be scanned to tiff format.\r\nDo you wish to continue?"), errortitle, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);
                    if (dlgres == DialogResult.No)
                        return false; //user can select not continue
                    axKScan1.IOStgFlt = "TIFF";
                    axKScan1.IOCompression = (int)KScanLib.enumKGCompression.KF_G42D;
                    colorpermittedatts = true;
                }
            }

            if (singlepage)
                axKScan1.DeviceMethod = KScanLib.enumDeviceMethod.KF_METHODSINGLEPAGE;
            else
                axKScan1.DeviceMethod = KScanLib.enumDeviceMethod.KF_METHODBATCH;
            // The file filter for choosing imports follows the storage format now in force.
            if (axKScan1.IOStgFlt == "JPG")
                ImageFormatType = DbAcqCommon.Types.ImageFormat.IM_JPG;
            else
                ImageFormatType = DbAcqCommon.Types.ImageFormat.IM_TIF;
            // References from a previous run are discarded before PageStart starts adding new
            // ones.
            m_fimpflattenedrefs.Clear();
            if (!System.IO.Directory.Exists(fiscanfilepath))
                m_fileimports = GetFileImportsCommonDialog(!singlepage, MessageFactory.GetString("DbAcquire_Kofax_FileImport_Source", "Kofax File Import"), ImageFormatType);
            else
                m_fileimports = GetFileImportsFromSpecifiedFolder(fiscanfilepath, !singlepage, MessageFactory.GetString("DbAcquire_Kofax_FileImport_Source", "Kofax File Import"), ImageFormatType);

            if (m_fileimports == null)
            {
                return false;
            }

            // PageEnd assigns each page's output name through PEFileName.
            axKScan1.IOWriteMode = KScanLib.enumKGIOWriteMode.KF_AUTONUMBERING;
            bool preaquirestatus = false;
            bool acquirestatus = false;

            preaquirestatus = kfxAction(KScanLib.enumAction.KS_ACQIMAGES);

            // Any error event raised during acquisition set m_kfxerrorreported.
            acquirestatus = !m_kfxerrorreported;

            ScanningDoEvents();

            // Persisted only outside configure mode, and only when a format attribute was changed
            // above.
            if (!configure && colorpermittedatts)
            {
                if (barcodeadjusted)
                    axKImgp1.Barcode = barcodecvalue;
                kfxSaveSettings(acqsource);
            }

            // Returns true once acquisition was started, whatever happened during it; the outcome
            // is in m_acquireerrorstatus.
            return true;
        }

        private bool kfxImageScan(DbAcqCommon.AcqSource acqsource, bool duplex, bool barcodes, bool singlepage, string targetfolder, bool colorpermitted, bool configure)
        {
			// kfx scanning. It applies the same format rules as file import, but based on the
			// scanner's own colour mode, where the 2, 16, 64 and 256 colour modes all require JPG.
			// It sets duplex to the request when supported, picks the device method, checks
			// pre-scan status and starts acquisition. Returns false if the user declines, a device
			// action fails, or any error event was raised.
			DbAcqCommon.Globals.LogEventMessage("Executing Kofax image scanning");
            m_ignorepaperout = false;
            bool duplexcvalue = false, barcodecvalue = false, duplexadjusted = false, barcodeadjusted = false, colorpermittedatts = false;
            DialogResult dlgres;

            if (axKImgp1.BarcodeCap)
            {
                if (axKImgp1.Barcode)
                {
                    barcodecvalue = axKImgp1.Barcode;
                    axKImgp1.Barcode = barcodes;
                    barcodeadjusted = true;
                }
            }

            if (!colorpermitted)
            {
                if (axKScan1.ScanColorMode != (short)KScanLib.enumContants.KS_BITONAL)
                {
                    dlgres = MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_ColorScanNotPermitted", "You are not permitted to scan in colour.\r\nDo you wish to continue to scan in black and white?"), errortitle, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);
                    if (dlgres == DialogResult.No)
                        return false; //user can select not continue
                    axKScan1.ScanColorMode = (short)KScanLib.enumContants.KS_BITONAL;
                    axKScan1.IOStgFlt = "TIFF";
                    axKScan1.IOCompression = (int)KScanLib.enumKGCompression.KF_G42D;
                    colorpermittedatts = true;
                }
            }

            if ((axKScan1.ScanColorMode == (short)KScanLib.enumContants.KS_256COLOR) || (axKScan1.ScanColorMode == (short)KScanLib.enumContants.KS_2COLOR) ||
                        (axKScan1.ScanColorMode == (short)KScanLib.enumContants.KS_64COLOR) || (axKScan1.ScanColorMode == (short)KScanLib.enumContants.KS_16COLOR))
            {
                if (axKScan1.IOStgFlt != "JPG")
                {
                    if (!kfxIOFilterCap("JPG") && ((axKScan1.IOCompressionCap & (int)KScanLib.enumKGCompression.KF_G4COLORJPEG)!=0))
                    {
                        MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_DeviceJPGUnsupportedForColor", "Color documents must be scanned to jpeg format.\r\nDevice does not support jpeg."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        return false;
                    }
                    dlgres = MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_ColorRequiresJPGFormat", "Color documents must be scanned to jpeg format.\r\nDo you wish to continue?"), errortitle, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);
                    if (dlgres == DialogResult.No)
                        return false; //user can select not continue
                    axKScan1.IOStgFlt = "JPG";
                    axKScan1.IOCompression = (int)KScanLib.enumKGCompression.KF_G4COLORJPEG;
                    colorpermittedatts = true;
                }
            }
            if (axKScan1.ScanColorMode == (short)KScanLib.enumContants.KS_BITONAL)
            {
                if (axKScan1.IOStgFlt != "TIFF")
                {
                    dlgres = MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_BWRequiresTIFFormat", "Black and white documents must be scanned to tiff format.\r\nDo you wish to continue?"), errortitle, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);
                    if (dlgres == DialogResult.No)
                        return false; //user can select not continue
                    axKScan1.IOStgFlt = "TIFF";
                    axKScan1.IOCompression = (int)KScanLib.enumKGCompression.KF_G42D;
                    colorpermittedatts = true;
                }
            }

            // Duplex is changed only on devices that support it, and the old value is kept for
            // restoring.
            if (axKScan1.ScanDuplexCap)
            {
                duplexcvalue = axKScan1.ScanDuplex;
                duplexadjusted = true;
                axKScan1.ScanDuplex = duplex;
            }

            // A single-page request and the automatic feeder source both use the single page
            // method; only other sources run as a batch.
            if (singlepage)
                axKScan1.DeviceMethod = KScanLib.enumDeviceMethod.KF_METHODSINGLEPAGE;
            else if (axKScan1.ScanSource == (short)KScanLib.enumKGScanSource.KF_AUTOMATICFEEDER)
                axKScan1.DeviceMethod = KScanLib.enumDeviceMethod.KF_METHODSINGLEPAGE;
            else
                axKScan1.DeviceMethod = KScanLib.enumDeviceMethod.KF_METHODBATCH;
            axKScan1.IOWriteMode = KScanLib.enumKGIOWriteMode.KF_AUTONUMBERING;

            // The loop body runs once. A failed status query ends the scan; otherwise a paper jam
            // only shows a warning and scanning starts afterwards.
            while (true)
            {
                if (!kfxAction(KScanLib.enumAction.KS_PRESCANSTATUS))
                   return false;

                if ((axKScan1.DeviceStatus & (int)KScanLib.enumKGDevStatus.KF_DS_READYFORSCAN) == 0)
                {
                    break;
                }

                if ((axKScan1.DeviceStatus & (int)KScanLib.enumKGDevStatus.KF_DS_PAPERJAM) > 0)
                {
                    MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_PaperJam", "Paper jam"), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    break;
                }

                break;
            }

            bool preaquirestatus = false;
            bool acquirestatus = false;

            preaquirestatus = kfxAction(KScanLib.enumAction.KS_ACQIMAGES);
            acquirestatus = !m_kfxerrorreported;

            ScanningDoEvents();

            // Barcode and duplex are restored to their saved values before writing, so only the
            // forced format changes are persisted.
            if (!configure && colorpermittedatts)
            {
                if (barcodeadjusted)
                    axKImgp1.Barcode = barcodecvalue;
                if (duplexadjusted)
                    axKScan1.ScanDuplex = duplexcvalue;
                kfxSaveSettings(acqsource);
            }

            return (preaquirestatus && acquirestatus);
        }

        private bool kfxImageAcquire(DbAcqCommon.AcqSource acqsource, bool duplex, bool barcodes, bool singlepage, string targetfolder, bool colorpermitted, bool cachemode, bool showdialog)
        {
            // Prepares a kfx run. It resets the page counter and error flag, connects and loads
            // INI settings, optionally shows the acquisition configuration dialog, and sets the
            // next PG number. It then scans or imports depending on the active device. When the
            // image processing control cannot detect barcodes, the AbFr engine is loaded
            // afterwards.
            bool kfxstart = false;
            int kfxconnectstatus;

            m_pageendexecuted = 0;

            m_kfxerrorreported = false;

            // In cache mode a device that is already reserved keeps its current settings instead
            // of reloading them from the INI file.
            if (cachemode)
            {
                bool b1, b2;
                b1 = (axKScan1 != null);
                b2 = false;
                if (b1)
                    b2 = axKScan1.DeviceReserved;
                if (!(b1 && b2))
                {
                    kfxconnectstatus = kfxConnectToChannel(acqsource);
                    if (kfxconnectstatus <= KFX_NOTCONNECTED)
                        return false;

                    kfxLoadSettings(acqsource);
                }

                // Cancelling the configuration dialog ends the run with no pages.
                if (showdialog)
                {
                    frmdbacScanSourceConfig frm = new frmdbacScanSourceConfig(this, acqsource, frmdbacScanSourceConfig.OperationTypes.OP_ACQUIRE);
                    frm.TargetFolder = targetfolder;
                    frm.DeviceSettingsDirty = m_devicesettingsdirty;
                    frm.ColorPermitted = colorpermitted;
                    frm.AcqSource = acqsource;
                    frm.ShowDialog();
                    ScanningDoEvents();
                    // The dialog reports whether it changed device settings, so the next public
                    // call can drop the cache.
                    m_devicesettingsdirty = frm.DeviceSettingsDirty;
                    bool okclicked = frm.OKClicked;
                    frm.Close();
                    if (!okclicked)
                        return false; //user can select not continue
                }
            }
            else
            {
                kfxconnectstatus = kfxConnectToChannel(acqsource);
                if (kfxconnectstatus <= KFX_NOTCONNECTED)
                    return false;

                kfxLoadSettings(acqsource);
            }

            // Numbering continues after the highest PG file already in the target folder.
            m_acquireoutfileidx = NextFileIndex(targetfolder);

            if (axKScan1.ActiveDevice == KScanLib.enumActiveDevice.KS_SCAN)
                kfxstart = kfxImageScan(acqsource, duplex, barcodes, singlepage, targetfolder, colorpermitted, cachemode);
            else
                kfxstart = kfxImageFileImport(acqsource, duplex, barcodes, singlepage, targetfolder, colorpermitted, cachemode);
            if (!kfxBarcodeCapable())
                AbFrLoadIfSpecified();
            return kfxstart;
        }

        private void ScanningDoEvents()
        {
            // Pumps messages, then pauses 100 ms, so that dialogs and control events are handled
            // before the next step.
            Application.DoEvents();
            System.Threading.Thread.Sleep(100);
        }

        private bool kfxImageProcOpenDialog(KimgpLib.enumActiveDialog dlg)
        {
            // Selects which dialog the Action command opens.
            axKImgp1.ActiveDialog = dlg;
            return kfxImageProcAction(KimgpLib.enumAction.KF_DO_OPENDIALOG);
        }

        private bool kfxImageProcAction(KimgpLib.enumAction action)
        {
            return kfxImageProcAction(action, true);
        }

        private bool kfxImageProcAction(KimgpLib.enumAction action, bool bdisplayerror)
        {
            // Setting Action runs the command. An exception from the control is reported through
            // kfxImageProcActionError and turned into false.
            try
            {
                axKImgp1.Action = action;
                return true;
            }
            catch (System.Exception ex)
            {
                kfxImageProcActionError(action, ex, bdisplayerror);
                return false;
            }
        }

        private void kfxImageProcActionError(KimgpLib.enumAction action, Exception ex, bool bdisplayerror)
        {
            // Titles the error after the action, shows it only when asked, and always logs it.
            string errortitle;
            if (action == KimgpLib.enumAction.KF_DO_OPENDIALOG)
                errortitle = MessageFactory.GetString("DbAcquire_Kofax_ErrTitle_OpenDialog", "Kofax Open Kofax Dialog");
            else if (action == KimgpLib.enumAction.KF_DO_READDEVICESETTINGS)
                errortitle = MessageFactory.GetString("DbAcquire_Kofax_ErrTitle_ReadSettings", "Kofax Read Device Settings");
            else if (action == KimgpLib.enumAction.KF_DO_WRITEDEVICESETTINGS)
                errortitle = MessageFactory.GetString("DbAcquire_Kofax_ErrTitle_WriteSettings", "Kofax Write Device Settings");
            else
                errortitle = this.errortitle;
            if (bdisplayerror)
                MessageBox.Show(ex.Message, errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
        }

        private bool kfxOpenDialog(KScanLib.enumActiveDialog dlg)
        {
            // Selects which scanner dialog the Action command opens.
            axKScan1.ActiveDialog = dlg;
            return kfxAction(KScanLib.enumAction.KS_DO_OPENDIALOG);
        }

        private bool kfxAction(KScanLib.enumAction action)
        {
            return kfxAction(action, true);
        }

        private bool kfxAction(KScanLib.enumAction action, bool bdisplayerror)
        {
            // Setting Action runs the command. An exception from the control is reported through
            // kfxActionError and turned into false.
            try
            {
                axKScan1.Action = action;
                return true;
            }
            catch (System.Exception ex)
            {
                kfxActionError(action, ex, bdisplayerror);
                return false;
            }
        }

        private void kfxActionError(KScanLib.enumAction action, Exception ex, bool bdisplayerror)
        {
            // Titles the error after the action, shows it only when asked, and always logs it.
            string errortitle;
            if (action == KScanLib.enumAction.KS_RSRVRELEASE)
                errortitle = MessageFactory.GetString("DbAcquire_Kofax_ErrTitle_UnreserveDevice", "Kofax Unreserve Device");
            else if (action == KScanLib.enumAction.KS_RSRVACQUIRE)
                errortitle = MessageFactory.GetString("DbAcquire_Kofax_ErrTitle_ReserveDevice", "Kofax Reserve Device");
            else if (action == KScanLib.enumAction.KS_RESET)
                errortitle = MessageFactory.GetString("DbAcquire_Kofax_ErrTitle_ResetDevice", "Kofax Reset Device");
            else if (action == KScanLib.enumAction.KS_ACQIMAGES)
                errortitle = MessageFactory.GetString("DbAcquire_Kofax_ErrTitle_ImagesStart", "Kofax Acquire Images Start");
            else if (action == KScanLib.enumAction.KS_PRESCANSTATUS)
                errortitle = MessageFactory.GetString("DbAcquire_Kofax_ErrTitle_PreScanStatus", "Kofax Pre scan status");
            else if (action == KScanLib.enumAction.KS_DO_OPENDIALOG)
                errortitle = MessageFactory.GetString("DbAcquire_Kofax_ErrTitle_OpenDialog", "Kofax Open Dialog");
            else if (action == KScanLib.enumAction.KS_DO_READDEVICESETTINGS)
                errortitle = MessageFactory.GetString("DbAcquire_Kofax_ErrTitle_ReadSettings", "Kofax Read Device Settings");
            else if (action == KScanLib.enumAction.KS_DO_WRITEDEVICESETTINGS)
                errortitle = MessageFactory.GetString("DbAcquire_Kofax_ErrTitle_WriteSettings", "Kofax Write Device Settings");
            else
                errortitle = this.errortitle;
            if (bdisplayerror)
                MessageBox.Show(ex.Message, errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
        }

        private bool kfxChannelValid(string kfxchannelname, ref bool bfimp)
        {
            // Searches scan channels first, then file-import channels, ignoring case; bfimp tells
            // which list matched. A name present in both lists counts as a scan channel.
            List<string> channelsc = kfxGetChannels(false);
            List<string> channelsfi = kfxGetChannels(true);

            foreach (string channel in channelsc)
            {
                if (channel.ToUpper() == kfxchannelname.ToUpper())
                {
                    bfimp = false;
                    return true;
                }
            }

            foreach (string channel in channelsfi)
            {
                if (channel.ToUpper() == kfxchannelname.ToUpper())
                {
                    bfimp = true;
                    return true;
                }
            }

            return false;
        }

        internal int kfxGetFileImportChannelCount()
        {
            // Number of file-import channels the control reports.
            return kfxGetChannels(true).Count;
        }

        internal string kfxGetFirstFileImportChannel()
        {
            // First file-import channel, or null when there is none.
            List<string> channelsfi = kfxGetChannels(true);
            if (channelsfi.Count > 0)
            {
                return channelsfi[0];
            }
            return null;
        }

        internal string kfxGetFirstScanChannel()
        {
            // First scan channel, or null when there is none.
            List<string> channelsc = kfxGetChannels(false);
            if (channelsc.Count > 0)
            {
                return channelsc[0];
            }
            return null;
        }

        internal List<string> kfxGetChannels(bool bfimp)
        {
            // Reads channel names from index 1 upward until an empty name. bfimp selects disk
            // (file-import) channels rather than scan channels. A query exception is logged.
            string channelname = "";
            short channelindex = 1;
            List<string> channels = new List<string>();

            for (; ; )
            {
                try
                {
                    if (bfimp)
                        channelname = axKScan1.get_DeviceDiskCap(channelindex);
                    else
                        channelname = axKScan1.get_DeviceScanCap(channelindex);
                }
                catch (Exception ex)
                {
					DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                }
                if (String.IsNullOrEmpty(channelname))
                    break;
                else
                    channels.Add(channelname);
                channelindex++;
            }
            return channels;
        }

        private void kfxGetDeviceRotationProps(ref KScanLib.enumKGRotate rotation)
        {
            // Devices without rotation support report no rotation.
            if (!axKScan1.DeviceRotateCap)
            {
                rotation = KScanLib.enumKGRotate.KS_ROTATENONE;
            }
            else
                rotation = axKScan1.DeviceRotate;
        }

        private void kfxSetDeviceRotationProps(KScanLib.enumKGRotate rotation)
        {
            // Devices without rotation support keep their setting unchanged.
            if (!axKScan1.DeviceRotateCap)
            {
                return;
            }
            axKScan1.DeviceRotate = rotation;
        }

        private void kfxGetDeviceDeleteProps(ref bool delete, ref int deletesize)
        {
            // Single-side mode is selected before reading, so the values come from the single-side
            // settings; deletion is also enabled.
            axKScan1.ScanSideMode = KScanLib.enumScanSideMode.KS_SCANSINGLESIDE;
            axKScan1.DeviceDeleteEnabled = true;

            deletesize = axKScan1.DeviceDelete;
            delete = axKScan1.DeviceDeleteChecked;
        }

        private void kfxSetDeviceDeleteProps(bool delete, int deletesize)
        {
            // Writes into the single-side settings, the same ones kfxGetDeviceDeleteProps reads.
            axKScan1.ScanSideMode = KScanLib.enumScanSideMode.KS_SCANSINGLESIDE;
            axKScan1.DeviceDeleteEnabled = true;

            axKScan1.DeviceDelete = deletesize;
            axKScan1.DeviceDeleteChecked = delete;
        }

        internal void kfxDeviceSettings(DbAcqCommon.AcqSource acqsource, bool colorpermitted, bool bloadsettings, bool bsavechanges)
        {
            // File-import channels get the local dialog for rotation, blank-page deletion and
            // colour mode; scan channels get the device dialog. The INI is saved only when the
            // dialog succeeded and savechanges is set.
            bool ret = false;

            if (bloadsettings)
                kfxLoadSettings(acqsource);
            if (acqsource.FileImport)
            {
                bool deletepage = false;
                int deletepagesize = 0;
                KScanLib.enumKGRotate rotation = KScanLib.enumKGRotate.KS_ROTATENONE;
                kfxGetDeviceRotationProps(ref rotation);
                kfxGetDeviceDeleteProps(ref deletepage, ref deletepagesize);
                frmdbacKfxFileImportProps frm = new frmdbacKfxFileImportProps();
                frm.Rotation = rotation;
                frm.DeletePage = deletepage;
                frm.DeletePageSize = deletepagesize;
                frm.ColorMode = m_kfxcolormode;
                frm.ShowDialog();
                if (frm.OKClicked)
                {
                    kfxSetDeviceDeleteProps(frm.DeletePage, frm.DeletePageSize);
                    kfxSetDeviceRotationProps(frm.Rotation);
                    m_kfxcolormode = frm.ColorMode;
                    ret = true;
                }
            }
            else
            {
                ret = kfxOpenDialog(KScanLib.enumActiveDialog.KS_DIALOG_DEVICE);
            }
            if (!ret)
                return;
            if (bsavechanges)
                kfxSaveSettings(acqsource);
        }

        private void kfxStorageFormat(DbAcqCommon.AcqSource acqsource, bool colorpermitted, bool bloadsettings, bool bsavechanges)
        {
            // Same flow as the clean-up helpers, opening the storage format dialog.
            bool ret;

            if (bloadsettings)
                kfxLoadSettings(acqsource);
            ret = kfxOpenDialog(KScanLib.enumActiveDialog.KS_DIALOG_OPENFILE);
            if (!ret)
                return;
            if (bsavechanges)
                kfxSaveSettings(acqsource);
        }

        internal int kfxLoadSettings(DbAcqCommon.AcqSource acqsource)
        {
            // Reads the source's INI file: scanner settings from section Scan, then, if that
            // worked, the file-import colour mode and the image processing settings from section
            // Image. With no INI file, scanner defaults (scan devices only) and barcode defaults
            // apply and 0 is returned. Returns 1 when both reads succeed and -1 otherwise; each
            // failed part falls back to its defaults.
            int ret = KFX_SETTINGSNOTFOUND;
            bool bscanstatus = false;
            bool bimgpstatus = false;
            string inifile = acqsource.Folder + "KofaxSource.ini";

            StringBuilder strbld;

            if (!System.IO.File.Exists(inifile))
            {
                if (axKScan1.ActiveDevice == KScanLib.enumActiveDevice.KS_SCAN)
                    kfxSetScanDefaults();
                kfxSetBarcodeDefaults();
                return KFX_SETTINGSNOTFOUND;
            }

            axKScan1.IniFileName = inifile;
            axKScan1.IniSectionName = "Scan";

            // Errors are not shown here; a failed read only causes defaults to be applied.
            bscanstatus = kfxAction(KScanLib.enumAction.KS_DO_READDEVICESETTINGS, false);

            if (bscanstatus && acqsource.FileImport)
            {
                strbld = new StringBuilder(255);
                string strcol = "";
                // The file-import colour mode is kept under its own INI key, written by
                // kfxSaveSettings; 255 is the buffer size passed to the API.
                GetPrivateProfileString("ElviRa", "Color", "", strbld, 255, inifile);
                strcol = strbld.ToString();
                m_kfxcolormode = ColorToValue(strcol);
            }

            if (bscanstatus)
            {
                axKImgp1.IniFileName = inifile;
                axKImgp1.IniSectionName = "Image";
                bimgpstatus = kfxImageProcAction(KimgpLib.enumAction.KF_DO_READDEVICESETTINGS, false);
            }

            if (!bscanstatus)
            {
                if (axKScan1.ActiveDevice == KScanLib.enumActiveDevice.KS_SCAN)
                    kfxSetScanDefaults();
            }
            if (!bimgpstatus)
                kfxSetBarcodeDefaults();

            if (bscanstatus && bimgpstatus)
                ret = KFX_DEVICESUCCESS;
            else
                ret = KFX_SETTINGSLOADFAILED;
            return ret;
        }

        private bool kfxSaveSettings(DbAcqCommon.AcqSource acqsource)
        {
            // Creates the source folder if needed. Writes scanner settings to section Scan, the
            // file-import colour mode when applicable, and image processing settings to section
            // Image of the same INI. Returns the result of the image processing write only; false
            // when the controls are not loaded or the folder cannot be created.
            string inifile = acqsource.Folder + "KofaxSource.ini";
            string kfxfolder = acqsource.Folder;
            bool bsavestatus = false;

            if (axKScan1 == null || axKImgp1 == null)
                return false;

            if (!Directory.Exists(kfxfolder))
            {
                try
                {
                    Directory.CreateDirectory(kfxfolder);
                }
                catch (Exception ex)
                {
					DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                    MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_Kofax_SaveFailed", "Unable to save Kofax device settings"), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return false;
                }
            }

            axKScan1.IniFileName = inifile;
            axKScan1.IniSectionName = "Scan";
            bsavestatus = kfxAction(KScanLib.enumAction.KS_DO_WRITEDEVICESETTINGS);
            if (bsavestatus && acqsource.FileImport)
                WritePrivateProfileString("ElviRa", "Color", ColorToString(m_kfxcolormode), inifile);
            axKImgp1.IniFileName = inifile;
            axKImgp1.IniSectionName = "Image";
            bsavestatus = kfxImageProcAction(KimgpLib.enumAction.KF_DO_WRITEDEVICESETTINGS);
            return bsavestatus;
        }

        private string ColorToString(KScanLib.enumContants col)
        {
            // Only 256 colour round-trips. Any other mode is written as bitonal, and ColorToValue
            // reads any unknown text back as bitonal.
            string strcol = "KSSCANCOLORMODEBITONAL";
            if (col == KScanLib.enumContants.KS_256COLOR)
                strcol = "KSSCANCOLORMODE256COLOR";
            return strcol;
        }
        private KScanLib.enumContants ColorToValue(string strcol)
        {
            KScanLib.enumContants col = KScanLib.enumContants.KS_BITONAL;
            if (strcol.ToUpper() == "KSSCANCOLORMODE256COLOR")
                col = KScanLib.enumContants.KS_256COLOR;
            return col;
        }

        /// <summary>
        /// Wrappers over the Win32 private profile functions; the write result is turned into 1 or
        /// 0.
        /// </summary>
        private static long WritePrivateProfileString(string section, string key,
            string val, string filePath) { return Win32.Kernel32.WritePrivateProfileString(section, key, val, filePath) ? 1 : 0; }
        private static int GetPrivateProfileString(string section, string key, string def,
            StringBuilder retVal, int size, string filePath) { return Win32.Kernel32.GetPrivateProfileString(section, key, def, retVal, size, filePath); }

        private void kfxSetBarcodeDefaults()
        {
            // Applies fixed barcode settings when the control reports barcode capability; used
            // when there is no INI or its image section could not be read.
            if (axKImgp1.BarcodeCap)
            {
                axKImgp1.Barcode = true;
                axKImgp1.BarWidth = 0.0f;
                axKImgp1.BarHeight = 0.5F;
                axKImgp1.BarType = 1;
                axKImgp1.BarMax = 11;
                axKImgp1.BarOrientation = 15;
                axKImgp1.BarHorzMax = 5;
                axKImgp1.BarQuality = KimgpLib.enumBarQuality.KF_BQ_ATTACHED;
                axKImgp1.BarRatio = false;
                axKImgp1.BarReturnsPatch = 0;
                axKImgp1.BarLearn = false;
                axKImgp1.BarLength = 0;
            }
        }

        private void kfxSetScanDefaults()
        {
            // Applies fixed scanner defaults: back side and duplex when supported, 300 dpi and A4
            // when supported, blank-page deletion, and no picking rectangle. The deletion and
            // picking values are set for single-side mode, then again for double-side mode when
            // back scanning is on.
            if (axKScan1.ScanBackCap)
                axKScan1.ScanBack = true;
            if (axKScan1.ScanDuplexCap)
                axKScan1.ScanDuplex = true;
            axKScan1.ScanSideMode = KScanLib.enumScanSideMode.KS_SCANSINGLESIDE;
            if ((axKScan1.ScanDpiCap & (int)KScanLib.enumKGDpi.KS_DPI300) > 0)
                axKScan1.ScanDpi = (short)KScanLib.enumKGDpi.KS_DPI300;
            if ((axKScan1.ScanSizeCap & (int)KScanLib.enumKGSize.KS_SIZE_A4) > 0)
                axKScan1.ScanSize = (short)KScanLib.enumKGSize.KS_SIZE_A4;
            axKScan1.DeviceDeleteEnabled = true;
            axKScan1.DeviceDelete = 2500;
            axKScan1.DeviceDeleteChecked = true;
            axKScan1.DevicePickingHeight = 0.0F;
            axKScan1.DevicePickingLeft = 0.0F;
            axKScan1.DevicePickingPixels = false;
            axKScan1.DevicePickingRect = false;
            axKScan1.DevicePickingTop = 0.0F;
            axKScan1.DevicePickingWidth = 0.0F;
            if (axKScan1.ScanBack)
            {
                axKScan1.ScanSideMode = KScanLib.enumScanSideMode.KS_SCANDOUBLESIDE;
                axKScan1.DeviceDeleteEnabled = true;
                axKScan1.DeviceDelete = 2500;
                axKScan1.DeviceDeleteChecked = true;
                axKScan1.DevicePickingHeight = 0.0F;
                axKScan1.DevicePickingLeft = 0.0F;
                axKScan1.DevicePickingPixels = false;
                axKScan1.DevicePickingRect = false;
                axKScan1.DevicePickingTop = 0.0F;
                axKScan1.DevicePickingWidth = 0.0F;
            }
        }

        private void kfxAbortScanning()
        {
            // Only batch runs can be aborted; the run is marked aborted and a busy device is
            // paused.
            if (axKScan1.DeviceMethod == KScanLib.enumDeviceMethod.KF_METHODBATCH)
            {
                m_acquireerrorstatus = ACQUIRED_ABORTED;
                m_acquireerrorstatusmsg = "Kofax file import process has been aborted";

                if (axKScan1.DeviceBusy)
                    kfxAction(KScanLib.enumAction.KS_PAUSE);
            }
        }

        private void kfxAddFimpRef(string filename, int pageidx, int fileidx)
        {
            // Records the source file, its 1-based page number and 1-based file number for the
            // page now being fed.
            FimpRef fimpref = new FimpRef();
            fimpref.FileName = filename;
            fimpref.PageIndex = pageidx;
            fimpref.FileIndex = fileidx;
            m_fimpflattenedrefs.Add(fimpref);
        }
        private void kfxGetDetectedBarcodes(List<Barcode> barcodes)
        {
            // Reads the barcodes found on the current page, at indices 1 through PEBarCodeCount.
            for (short ixbc = 1; ixbc <= axKImgp1.PEBarCodeCount; ixbc++)
            {
                Barcode barcode = new Barcode();
                barcode.Left = axKImgp1.get_PEBarCodeLeft(ixbc);
                barcode.Top = axKImgp1.get_PEBarCodeTop(ixbc);
                barcode.Value = axKImgp1.get_PEBarCodeString(ixbc);
                barcode.Type = kfxenumBarcodeType(axKImgp1.get_PEBarCodeType(ixbc));
                barcode.RecognitionSource = DbAcqCommon.Types.BarcodeDetectSource.BC_KOFAX;
                barcodes.Add(barcode);
            }
        }
        private string kfxenumBarcodeType(short ntype)
        {
            // Maps known barcode type codes to names; an unknown code is returned as its number.
            string stype = "";
            if (ntype == (short)KimgpLib.enumBarType.KF_BT_CODE39)
                stype = "Code39";
            else if (ntype == (short)KimgpLib.enumBarType.KF_BT_CODE128)
                stype = "Code128";
            else if (ntype == (short)KimgpLib.enumBarType.KF_BT_I2OF5)
                stype = "Interleaved 2 of 5";
            else if (ntype == (short)KimgpLib.enumBarType.KF_BT_L2OF5)
                stype = "Linear 2 of 5";
            else if (ntype == (short)KimgpLib.enumBarType.KF_BT_AZ)
                stype = "AZ";
            else if (ntype == (short)KimgpLib.enumBarType.KF_BT_CODABAR)
                stype = "Codabar";
            else if (ntype == (short)KimgpLib.enumBarType.KF_BT_CODE93)
                stype = "Code93";
            else if (ntype == (short)KimgpLib.enumBarType.KF_BT_DM)
                stype = "DM";
            else if (ntype == (short)KimgpLib.enumBarType.KF_BT_EAN)
                stype = "EAN";
            else if (ntype == (short)KimgpLib.enumBarType.KF_BT_MC)
                stype = "MC";
            else if (ntype == (short)KimgpLib.enumBarType.KF_BT_PDF417)
                stype = "PDF417";
            else if (ntype == (short)KimgpLib.enumBarType.KF_BT_POSTNET)
                stype = "PostNet";
            else if (ntype == (short)KimgpLib.enumBarType.KF_BT_QR)
                stype = "QR";
            else if (ntype == (short)KimgpLib.enumBarType.KF_BT_UPCA)
                stype = "UPCA";
            else if (ntype == (short)KimgpLib.enumBarType.KF_BT_UPCE)
                stype = "UPCE";
            else
                stype = ntype.ToString();
            return stype;
        }
        private string kfxGetCompression()
        {
            // Describes the compression setting for display, or unknown for a code not listed.
            string comp = MessageFactory.GetString("DbAcquire_Unknown", "unknown");
            if (axKScan1.IOCompression == (int)KScanLib.enumKGCompression.KF_G31D)
                comp = MessageFactory.GetString("DbAcquire_Kofax_GCOMPG31D", "Group3/1D");
            else if (axKScan1.IOCompression == (int)KScanLib.enumKGCompression.KF_G32D)
                comp = MessageFactory.GetString("DbAcquire_Kofax_GCOMPG32D", "Group3/2D");
            else if (axKScan1.IOCompression == (int)KScanLib.enumKGCompression.KF_G42D)
                comp = MessageFactory.GetString("DbAcquire_Kofax_GCOMPG4", "Group4");
            else if (axKScan1.IOCompression == (int)KScanLib.enumKGCompression.KF_G4RAW)
                comp = MessageFactory.GetString("DbAcquire_Kofax_GCOMPG4RAW", "Group4Raw");
            else if (axKScan1.IOCompression == (int)KScanLib.enumKGCompression.KF_G4IBMMMR)
                comp = MessageFactory.GetString("DbAcquire_Kofax_GCOMPIBMMMR", "IBMMMR");
            else if (axKScan1.IOCompression == (int)KScanLib.enumKGCompression.KF_G4COLORJPEG)
                comp = MessageFactory.GetString("DbAcquire_Kofax_GCOMPJPEG", "JPG");
            else if (axKScan1.IOCompression == (int)KScanLib.enumKGCompression.KF_G4LZW)
                comp = MessageFactory.GetString("DbAcquire_Kofax_GCOMPLZW", "LZW");
            else if (axKScan1.IOCompression == (int)KScanLib.enumKGCompression.KF_G4PACKBITS)
                comp = MessageFactory.GetString("DbAcquire_Kofax_GCOMPPACKBITS", "PackBits");
            else if (axKScan1.IOCompression == (int)KScanLib.enumKGCompression.KF_G4PACKBYTES)
                comp = MessageFactory.GetString("DbAcquire_Kofax_GCOMPPACKBYTES", "PackBytes");
            else if (axKScan1.IOCompression == (int)KScanLib.enumKGCompression.KF_G4PACKDIB)
                comp = MessageFactory.GetString("DbAcquire_Kofax_GCOMPPACKDIB", "PackDIB");
            else if (axKScan1.IOCompression == (int)KScanLib.enumKGCompression.KF_RAW)
                comp = MessageFactory.GetString("DbAcquire_Kofax_GCOMPRAW", "Raw");
            else if (axKScan1.IOCompression == (int)KScanLib.enumKGCompression.KF_G4REE)
                comp = MessageFactory.GetString("DbAcquire_Kofax_GCOMPREE", "REE");
            else if (axKScan1.IOCompression == (int)KScanLib.enumKGCompression.KF_G4RLE4)
                comp = MessageFactory.GetString("DbAcquire_Kofax_GCOMPRLE4", "RLE4");
            else if (axKScan1.IOCompression == (int)KScanLib.enumKGCompression.KF_G4RLE8)
                comp = MessageFactory.GetString("DbAcquire_Kofax_GCOMPRLE8", "RLE8");
            else if (axKScan1.IOCompression == (int)KScanLib.enumKGCompression.KF_G42Dfax4)
                comp = MessageFactory.GetString("DbAcquire_Kofax_GCOMPTIFF2", "TIFF2");
            return comp;
        }

        private string kfxGetScanColor()
        {
            // Describes the scan colour mode for display; the 16 and 64 colour modes show as
            // grayscale.
            string data = MessageFactory.GetString("DbAcquire_Unknown", "unknown");
            if (axKScan1.ScanColorMode == (short)KScanLib.enumContants.KS_16COLOR)
                data = MessageFactory.GetString("DbAcquire_Grayscale", "Grayscale");
            else if (axKScan1.ScanColorMode == (short)KScanLib.enumContants.KS_2COLOR)
                data = MessageFactory.GetString("DbAcquire_Color", "Color");
            else if (axKScan1.ScanColorMode == (short)KScanLib.enumContants.KS_64COLOR)
                data = MessageFactory.GetString("DbAcquire_Grayscale", "Grayscale");
            else if (axKScan1.ScanColorMode == (short)KScanLib.enumContants.KS_256COLOR)
                data = MessageFactory.GetString("DbAcquire_Color", "Color");
            else if (axKScan1.ScanColorMode == (short)KScanLib.enumContants.KS_ALLCOLOR)
                data = MessageFactory.GetString("DbAcquire_All", "All");
            else if (axKScan1.ScanColorMode == (short)KScanLib.enumContants.KS_BITONAL)
                data = MessageFactory.GetString("DbAcquire_Black_and_White", "Black and white");
            return data;
        }

        private string kfxGetScanDPI()
        {
            // Describes the scan resolution for display; custom resolution appends the control's
            // custom value.
            string data = MessageFactory.GetString("DbAcquire_Unknown", "unknown");
            if (axKScan1.ScanDpi == (short)KScanLib.enumKGDpi.KS_DPI75)
                data = "75";
            else if (axKScan1.ScanDpi == (short)KScanLib.enumKGDpi.KS_DPI100)
                data = "100";
            else if (axKScan1.ScanDpi == (short)KScanLib.enumKGDpi.KS_DPI150)
                data = "150";
            else if (axKScan1.ScanDpi == (short)KScanLib.enumKGDpi.KS_DPI180)
                data = "180";
            else if (axKScan1.ScanDpi == (short)KScanLib.enumKGDpi.KS_DPI200)
                data = "200";
            else if (axKScan1.ScanDpi == (short)KScanLib.enumKGDpi.KS_DPI240)
                data = "240";
            else if (axKScan1.ScanDpi == (short)KScanLib.enumKGDpi.KS_DPI300)
                data = "300";
            else if (axKScan1.ScanDpi == (short)KScanLib.enumKGDpi.KS_DPI360)
                data = "360";
            else if (axKScan1.ScanDpi == (short)KScanLib.enumKGDpi.KS_DPI400)
                data = "400";
            else if (axKScan1.ScanDpi == (short)KScanLib.enumKGDpi.KS_DPI600)
                data = "600";
            else if (axKScan1.ScanDpi == (short)KScanLib.enumKGDpi.KS_DPI720)
                data = "720";
            else if (axKScan1.ScanDpi == (short)KScanLib.enumKGDpi.KS_DPICUSTOM)
                data = MessageFactory.GetString("DbAcquire_Custom_Prompt", "Custom:") + axKScan1.ScanCustomRes;
            else if (axKScan1.ScanDpi == (short)KScanLib.enumKGDpi.KS_DPIPANEL)
                data = MessageFactory.GetString("DbAcquire_Panel", "Panel");
            return data;
        }

        private string kfxGetScanSize()
        {
            // Describes the scan page size for display, or unknown for a size not listed.
            string data = MessageFactory.GetString("DbAcquire_Unknown", "unknown");
            if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_A0)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_A0", "A0");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_A1)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_A1", "A1");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_A2)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_A2", "A2");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_A3)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_A3", "A3");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_A4)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_A4", "A4");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_A5)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_A5", "A5");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_B)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_B", "B");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_B0)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_B0", "B0");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_B1)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_B1", "B1");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_B2)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_B2", "B2");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_B3)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_B3", "B3");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_B4)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_B4", "B4");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_B5)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_B5", "B5");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_B6)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_B6", "B6");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_BUSINESS)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_Business", "Business");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_COUPON)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_Coupon", "Coupon");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_LEGAL)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_Legal", "Legal");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_LETTER)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_Letter", "Letter");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_MAXIMUM)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_Maximum", "Maximum");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_MINIMUM)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_Mininum", "Minimum");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_PANEL)
                data = MessageFactory.GetString("DbAcquire_Panel", "Panel");
            else if (axKScan1.ScanSize == (short)KScanLib.enumKGSize.KS_SIZE_PERSONAL)
                data = MessageFactory.GetString("DbAcquire_Kofax_Size_Personal", "Personal");
            return data;
        }
        internal bool kfxGetStorageFormatData(ref string description)
        {
            // Builds a summary of storage extension and compression; false when querying the
            // control throws, which includes controls that are not loaded.
            try
            {
                description = MessageFactory.GetString("DbAcquire_Format_Prompt", "Format:") + axKScan1.IOStgFltExt + ", " + MessageFactory.GetString("DbAcquire_Compression_Prompt", "Compression:") + kfxGetCompression();
            }
            catch (System.Exception ex)
            {
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                return false;
            }
            return true;
        }

        internal void kfxFimpDeviceData(ref string description)
        {
            // File import has no scanner colour setting, so the description comes from
            // m_kfxcolormode.
            if (m_kfxcolormode == KScanLib.enumContants.KS_256COLOR)
                description = MessageFactory.GetString("DbAcquire_Color", "Color");
            else
                description = MessageFactory.GetString("DbAcquire_Black_and_White", "Black and white");
        }
        internal bool kfxDeviceData(ref string description)
        {
            // Builds a page size, resolution and colour summary; false when querying the control
            // throws.
            try
            {
                description = MessageFactory.GetString("DbAcquire_PageSize_Prompt", "Page size:") + kfxGetScanSize() + ", " + MessageFactory.GetString("DbAcquire_Resolution_Prompt", "Resolution:") + kfxGetScanDPI() + ", " + kfxGetScanColor();
            }
            catch (System.Exception ex)
            {
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                return false;
            }
            return true;
        }

        internal bool kfxBarcodeCapable()
        {
            // False when the control is not loaded or the capability query throws.
            if (axKImgp1 == null)
                return false;

            try
            {
                return axKImgp1.BarcodeCap;
            }
            catch (System.Exception ex)
            {
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                return false;
            }
        }
        internal bool kfxBarcodeData(ref bool capable, ref string description)
        {
            // Returns false when the controls are not loaded or no device is reserved; capable is
            // set before the reservation check.
            if (axKImgp1 == null)
                return false;
            capable = kfxBarcodeCapable();
            if (!axKScan1.DeviceReserved)
                return false;
            if (capable)
            {
                if (axKImgp1.Barcode)
                    description = MessageFactory.GetString("DbAcquire_Kofax_BarcodesOn", "Kofax Barcode detection on");
                else
                    description = MessageFactory.GetString("DbAcquire_Kofax_BarcodesOff", "Kofax Barcode detection off");
            }
            else
                description = MessageFactory.GetString("DbAcquire_Kofax_BarcodesNotAvailable", "Kofax Barcode detection not available");
            return true;
        }

        internal bool kfxDeskewData(ref bool capable, ref string description)
        {
            // Each of these summary methods sets capable to false, then reads the capability, and
            // writes description only when capable. Any control exception is logged and returns
            // false.
            capable = false;
            try
            {
                capable = axKImgp1.SkewCorrectCap;
                if (capable)
                {
                    if (axKImgp1.SkewDetect && axKImgp1.SkewCorrect)
                    {
                        description = MessageFactory.GetString("DbAcquire_KofaxFunction_On", "On") + ":" + axKImgp1.SkewMinAngle + " - " + axKImgp1.SkewMaxAngle;
                    }
                    else
                        description = MessageFactory.GetString("DbAcquire_KofaxFunction_Off", "Off");
                }
            }
            catch (System.Exception ex)
            {
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                return false;
            }
            return true;
        }
        internal bool kfxBlackBorderRemovalData(ref bool capable, ref string description)
        {
            capable = false;
            try
            {
                capable = axKImgp1.BlackBorderCap;
                if (capable)
                {
                    if (axKImgp1.BlackBorder && axKImgp1.BlackBorderCropImage)
                    {
                        description = MessageFactory.GetString("DbAcquire_KofaxFunction_On", "On") + ":" + MessageFactory.GetString("DbAcquire_Kofax_WhitenoiseGapIs", "Whitenoise gap is") + " " + axKImgp1.BlackBorderWhiteNoiseGap;
                    }
                    else
                        description = MessageFactory.GetString("DbAcquire_KofaxFunction_Off", "Off");
                }
            }
            catch (System.Exception ex)
            {
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                return false;
            }
            return true;
        }
        internal bool kfxDeshadeData(ref bool capable, ref string description)
        {
            capable = false;
            try
            {
                capable = axKImgp1.DeshadeCap;
                if (capable)
                {
                    if (axKImgp1.DeshadeDetect && axKImgp1.DeshadeCorrect)
                    {
                        description = MessageFactory.GetString("DbAcquire_KofaxFunction_On", "On");
                    }
                    else
                        description = MessageFactory.GetString("DbAcquire_KofaxFunction_Off", "Off");
                }
            }
            catch (System.Exception ex)
            {
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                return false;
            }
            return true;
        }
        internal bool kfxDespeckleData(ref bool capable, ref string description)
        {
            capable = false;
            try
            {
                capable = axKImgp1.DespeckleCap;
                if (capable)
                {
                    if (axKImgp1.Despeckle)
                    {
                        description = MessageFactory.GetString("DbAcquire_KofaxFunction_On", "On") + ":" + MessageFactory.GetString("DbAcquire_Width", "Width") + " " + axKImgp1.DespeckleWidth + ", " + MessageFactory.GetString("DbAcquire_Height", "Height") + " " + axKImgp1.DespeckleHeight;
                    }
                    else
                        description = MessageFactory.GetString("DbAcquire_KofaxFunction_Off", "Off");
                }
            }
            catch (System.Exception ex)
            {
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                return false;
            }
            return true;
        }
        internal bool kfxEdgeEnhancementData(ref bool capable, ref string description)
        {
            capable = false;
            try
            {
                capable = axKImgp1.EdgeEnhancementCap;
                if (capable)
                {
                    if (axKImgp1.EdgeEnhancement)
                        description = MessageFactory.GetString("DbAcquire_KofaxFunction_On", "On");
                    else
                        description = MessageFactory.GetString("DbAcquire_KofaxFunction_Off", "Off");
                }
            }
            catch (System.Exception ex)
            {
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                return false;
            }
            return true;
        }
        internal bool kfxLineRemovalData(ref bool capable, ref string description)
        {
            capable = false;
            try
            {
                capable = axKImgp1.HorzLineRemovalCap && axKImgp1.VertLineRemovalCap;
                if (capable)
                {
                    if (axKImgp1.HorzLineRemoval || axKImgp1.VertLineRemoval)
                    {
                        description = MessageFactory.GetString("DbAcquire_KofaxFunction_On", "On");
                    }
                    else
                        description = MessageFactory.GetString("DbAcquire_KofaxFunction_Off", "Off");
                }
            }
            catch (System.Exception ex)
            {
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                return false;
            }
            return true;
        }
        internal bool kfxStreakRemovalData(ref bool capable, ref string description)
        {
            capable = false;
            try
            {
                capable = axKImgp1.StreakRemovalCap;
                if (capable)
                {
                    if (axKImgp1.StreakRemoval)
                    {
                        description = MessageFactory.GetString("DbAcquire_KofaxFunction_On", "On") + ":" + MessageFactory.GetString("DbAcquire_Width", "Width") + " " + axKImgp1.StreakWidth;
                    }
                    else
                        description = MessageFactory.GetString("DbAcquire_KofaxFunction_Off", "Off");
                }
            }
            catch (System.Exception ex)
            {
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                return false;
            }
            return true;
        }

        private void axKScan1_PageEnd(object sender, EventArgs e)
        {
            // Records one page side. In file import it looks up the source file of this page from
            // m_fimpflattenedrefs and advances the progress form. A front side creates a new Page,
            // and a back side fills the current one. Kept sides get PG file names handed back
            // through PEFileName; discarded sides get an empty name. Finally, for file import,
            // finished source files may be moved to the post-import folder.
            string filename = "";
            FimpRef fimpref = null;

            // From now on a paper-out error means the stack has ended.
            m_ignorepaperout = true;
            m_pageendexecuted++;
            
            if (axKScan1.ActiveDevice == KScanLib.enumActiveDevice.KS_FILEIMPORT)
            {
                // Page-end count is 1-based, while the refs list is 0-based; the range test covers
                // a page without a ref.
                int pgreference = m_pageendexecuted - 1;
                if ((pgreference >= 0) && (pgreference < m_fimpflattenedrefs.Count))
                {
                    fimpref = m_fimpflattenedrefs[pgreference];
                    filename = fimpref.FileName;
                }

                if (frmprog != null)
                {
                    if (fimpref != null)
                        frmprog.UpdateProgress(fimpref.FileIndex);
                }
            }
            // A front side always starts a new Page, even when it is discarded, so the back side
            // has a page to attach to.
            if (axKScan1.PEFront)
            {
                m_acquiredpage = new Page();
                m_pages.Add(m_acquiredpage);
                m_acquiredpage.SourceFileName = filename;

                if (axKScan1.PEDelete)
                {
                    DbAcqCommon.Globals.LogEventMessage("Page end front page discarded");
                    m_acquiredpage.FrontDiscarded = true;
                    // An empty output name is given to the control for a discarded side.
                    axKScan1.PEFileName = "";
                }
                else
                {
                    // Barcodes found by the image processing control during capture are read here,
                    // per side.
                    if (kfxBarcodeCapable())
                    {
                        if (axKImgp1.Barcode)
                            kfxGetDetectedBarcodes(m_acquiredpage.FrontBarcodes);
                    }
                    // The name is target folder, PG, the padded index and the storage filter's
                    // extension, and it is handed to the control as this page's output name.
                    m_acquiredpage.FrontFileName = m_scantargetfolder + "PG" + DbAcqCommon.Globals.PaddedFileIndexTo4(m_acquireoutfileidx) + "." + axKScan1.IOStgFltExt;
                    axKScan1.PEFileName = m_acquiredpage.FrontFileName;
                    DbAcqCommon.Globals.LogEventMessage("Page end front file name=" + m_acquiredpage.FrontFileName);
                    m_acquireoutfileidx++;
                }
            }
            // A back-side event expects a front event earlier in this run to have set
            // m_acquiredpage.
            if (!axKScan1.PEFront)
            {
                if (axKScan1.PEDelete)
                {
                    DbAcqCommon.Globals.LogEventMessage("Page end back page discarded");
                    m_acquiredpage.BackDiscarded = true;
                    axKScan1.PEFileName = "";
                }
                else
                {
                    if (kfxBarcodeCapable())
                    {
                        if (axKImgp1.Barcode)
                            kfxGetDetectedBarcodes(m_acquiredpage.BackBarcodes);
                    }
                    m_acquiredpage.BackFileName = m_scantargetfolder + "PG" + DbAcqCommon.Globals.PaddedFileIndexTo4(m_acquireoutfileidx) + "." + axKScan1.IOStgFltExt;
                    DbAcqCommon.Globals.LogEventMessage("Page end back file name=" + m_acquiredpage.BackFileName);
                    axKScan1.PEFileName = m_acquiredpage.BackFileName;
                    m_acquireoutfileidx++;
                }
            }

            // This block indexes m_fimpflattenedrefs without a range test, so it relies on
            // PageStart having added a ref for every page.
            if (axKScan1.ActiveDevice == KScanLib.enumActiveDevice.KS_FILEIMPORT)
            {
                int pgreference = m_pageendexecuted - 1;
                string currentfile = m_fimpflattenedrefs[pgreference].FileName;
                string priorfile = "";
                if (!String.IsNullOrEmpty(m_acqsource.PostImportSource))
                {
                    // When this page comes from a different file than the previous page, the
                    // previous file is finished and moved. For refs a.tif, a.tif, b.tif, the third
                    // page moves a.tif.
                    if (pgreference > 0)
                    {
                        priorfile = m_fimpflattenedrefs[pgreference - 1].FileName;

                        if (!String.IsNullOrEmpty(priorfile))
                        {
                            if (currentfile != priorfile)
                            {
                                CopyImportedFileToTarget(priorfile, m_acqsource.PostImportSource);
                            }
                        }
                    }
                    // When this page's ref is the last one recorded so far, the current file is
                    // moved too.
                    if (pgreference == m_fimpflattenedrefs.Count - 1)
                    {
                        CopyImportedFileToTarget(currentfile, m_acqsource.PostImportSource);
                    }
                }

            }
			System.Windows.Forms.Application.DoEvents();
        }

        private bool CopyImportedFileToTarget(string filename, string folderto)
        {
            // Moves filename into folderto by copying with overwrite and then deleting the source,
            // creating folderto first if needed. Each failure is logged and returns false; when
            // the copy fails the source stays in place.
            if (!System.IO.Directory.Exists(folderto))
            {
                try
                {
                    System.IO.Directory.CreateDirectory(folderto);
                }
                catch (Exception ex)
                {
                    DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                    return false;
                }
            }
            try
            {
                string ofile = System.IO.Path.GetFileName(filename);
                System.IO.File.Copy(filename, folderto + "\\" + ofile, true);
            }
            catch (Exception ex)
            {
                DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                return false;
            }
            try
            {
                System.IO.File.Delete(filename);
            }
            catch (Exception ex)
            {
                DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                return false;
            }
            return true;
        }

        private void axKScan1_PageStart(object sender, EventArgs e)
        {
            // Feeds file import pages to the control. An empty PSFileName starts the next file at
            // page 1. Otherwise the next page of the current file is served while pages remain,
            // then the next file, and an empty name is set once all are used. Every page served
            // gets a FimpRef. An exception marks the run as failed and stops feeding.
            try
            {
                if (axKScan1.ActiveDevice == KScanLib.enumActiveDevice.KS_FILEIMPORT)
                {
                    if (string.IsNullOrEmpty(axKScan1.PSFileName))
                    {
                        if (m_fimpfileindex < m_fileimports.Length)
                        {
                            axKScan1.PSFileName = m_fileimports[m_fimpfileindex];
                            m_fimppaneidx = 0;
                            // PSPage is 1-based; for a three-page file the pages served are 1, 2
                            // and 3 before the next file starts.
                            axKScan1.PSPage = (short)(m_fimppaneidx + 1);
                            m_fimppaneidx++;
                            // Incremented before the ref is added, so FileIndex in the ref is
                            // 1-based and matches the progress form's scale.
                            m_fimpfileindex++;
                            kfxAddFimpRef(axKScan1.PSFileName, axKScan1.PSPage, m_fimpfileindex);
                        }
                    }
                    else
                    {
                        if (m_fimppaneidx < axKScan1.PSPageCount)
                        {
                            axKScan1.PSPage = (short)(m_fimppaneidx + 1);
                            m_fimppaneidx++;
                            kfxAddFimpRef(axKScan1.PSFileName, axKScan1.PSPage, m_fimpfileindex);
                        }
                        else if (m_fimpfileindex < m_fileimports.Length)
                        {
                            m_fimppaneidx = 0;
                            axKScan1.PSFileName = m_fileimports[m_fimpfileindex];
                            axKScan1.PSPage = (short)(m_fimppaneidx + 1);
                            m_fimppaneidx++;
                            m_fimpfileindex++;
                            kfxAddFimpRef(axKScan1.PSFileName, axKScan1.PSPage, m_fimpfileindex);
                        }
                        else
                            axKScan1.PSFileName = "";
                    }
                }
            }
            catch (System.Exception ex)
            {
                m_acquireerrorstatus = ACQUIRED_ERROR;
                m_acquireerrorstatusmsg = ex.Message;
                // Clearing the name stops further pages after an error.
                axKScan1.PSFileName = "";
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());
                MessageBox.Show(ex.Message, MessageFactory.GetString("DbAcquire_Kofax_ErrTitle_AcquirePage", "Kofax Acquire Page"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        private void axKScan1_ErrorEvent(object sender, AxKScanLib._DKScanEvents_ErrorEvent e)
        {
            // Ignores success codes, and paper-out once a page has ended. A batch-end code marks
            // the run aborted and any other code marks it failed. The code is written to the
            // control's Err, m_kfxerrorreported is set, and the user sees the code and text.
            if (e.nError == (int)KScanLib.enumError.KS_ERROR_SUCCESS)
                return;
            if ((e.nError == (int)KScanLib.enumError.KS_ADF_PAPEROUT) && (m_ignorepaperout))
                return;
            if (e.nError == (int)KScanLib.enumError.KS_ERROR_BATCH_END)
                m_acquireerrorstatus = ACQUIRED_ABORTED;
            else
                m_acquireerrorstatus = ACQUIRED_ERROR;
            m_acquireerrorstatusmsg = e.nError + " " + e.strError;
            axKScan1.Err = e.nError;
            m_kfxerrorreported = true;
            MessageBox.Show(e.nError + " " + e.strError, MessageFactory.GetString("DbAcquire_Kofax_ErrTitle_AcquireImages", "Kofax Acquire Images"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        public string LastErrorMessgage()
        {
            // Message of the last abort or error; empty after a run with none, since ImageAcquire
            // resets it.
            return m_acquireerrorstatusmsg;
        }

        private void axKScan1_Idle(object sender, EventArgs e)
        {
            // Keeps the user interface responsive while the control is idle.
            System.Windows.Forms.Application.DoEvents();
        }

        private void axKScan1_BatchEnd(object sender, EventArgs e)
        {
            // Only batch runs create a progress form in BatchStart, so only they close one here.
            if (axKScan1.DeviceMethod == KScanLib.enumDeviceMethod.KF_METHODBATCH)
            {
                if (frmprog != null)
                {
                    frmprog.Hide();
                    frmprog.Close();
                    frmprog = null;
                }
            }
        }

        private void axKScan1_BatchStart(object sender, EventArgs e)
        {
            // In batch mode shows a progress form when the source asks for one. A scan run gets a
            // form with no scale, and a file import run gets a scale of one step per source file.
            // The intervention button aborts the run through kfxAbortScanning.
            if (axKScan1.DeviceMethod == KScanLib.enumDeviceMethod.KF_METHODBATCH)
            {
                if (axKScan1.ActiveDevice == KScanLib.enumActiveDevice.KS_SCAN)
                {
                    if ((m_acqsource != null) && (UseProgressDialog(m_acqsource)))
                    {
                        frmprog = new frmdbacProgress(frmdbacProgress.ProgressMode.PROG_SCANNING);
                        frmprog.Caption = MessageFactory.GetString("DbAcquire_Progress_Importing_Title", "Import");
                        frmprog.InterventionAction += this.kfxProgressIntervention_Click;
                        frmprog.Show();
                    }
                    ScanningDoEvents();
                }
                else //KS_FILEIMPORT
                {
                    if (axKScan1.ActiveDevice == KScanLib.enumActiveDevice.KS_FILEIMPORT)
                    {
                        if ((m_acqsource != null) && (UseProgressDialog(m_acqsource)))
                        {
                            frmprog = new frmdbacProgress(frmdbacProgress.ProgressMode.PROG_FILEIMPORT);
                            frmprog.Caption = MessageFactory.GetString("DbAcquire_Progress_Importing_Title", "Import");
                            frmprog.InterventionAction += this.kfxProgressIntervention_Click;
                            frmprog.MinValue = 0;
                            frmprog.MaxValue = m_fileimports.Length;
                            frmprog.Value = 0;
                            frmprog.Show();
                        }
                        ScanningDoEvents();
                    }
                }
            }
        }

        private void kfxProgressIntervention_Click()
        {
            System.Windows.Forms.Application.DoEvents();
            // Aborts the kfx batch and pumps messages so the device can react.
            kfxAbortScanning();
            ScanningDoEvents();
        }

        private void DbFimpProgressIntervention_Click()
        {
            // The import loop sees the flag after the current frame.
            m_dbfimpabort = true;
            ScanningDoEvents();
        }

        private bool fimpImageFileImport(DbAcqCommon.AcqSource acqsource, ref DbAcqCommon.FileImportProps fimpprops, DbAcqCommon.BIBarcodeProps bibarcodeprops, DbAcqCommon.AbFrBarcodeProps abfrbarcodeprops, bool duplex, bool barcodes, bool singlepage, string targetfolder, bool colorpermitted, bool cachemode, bool showdialog)
        {
			// Outer step of the built-in file import. It loads the import settings unless cached,
			// optionally shows the acquisition configuration dialog, and forces black and white
			// when colour is not permitted and the user agrees. It then loads the AbFr engine if
			// configured and runs the import. When not in cache mode, a forced change is saved
			// with SaveProperties.
			DbAcqCommon.Globals.LogEventMessage("Executing DbFileImport");
            string errormessage = "";
            string outfilename = acqsource.Folder + "DbFileImport.xml";
            DialogResult dlgres;
            bool bfimportresult = false;
            bool colorpermittedatts = false;

            if (!cachemode || (fimpprops == null))
            {
                // The caller passes m_fimpprops by reference, so assigning the field also replaces
                // fimpprops.
                m_fimpprops = new DbAcqCommon.FileImportProps();
                m_fimpprops.LoadXML(acqsource.Folder + "DbFileImport.xml", ref errormessage);
            }
            if (cachemode)
            {
                if (showdialog)
                {
                    frmdbacScanSourceConfig frm = new frmdbacScanSourceConfig(this, acqsource, frmdbacScanSourceConfig.OperationTypes.OP_ACQUIRE);
                    frm.DeviceSettingsDirty = m_devicesettingsdirty;
                    frm.TargetFolder = targetfolder;
                    frm.ColorPermitted = colorpermitted;
                    frm.AcqSource = acqsource;
                    frm.FimpProps = fimpprops;
                    frm.BiBarcodeProps = bibarcodeprops;
                    frm.AbFrBarcodeProps = abfrbarcodeprops;
                    frm.ShowDialog();
                    ScanningDoEvents();
                    m_devicesettingsdirty = frm.DeviceSettingsDirty;
                    bool okclicked = frm.OKClicked;
                    frm.Close();
                    if (!okclicked)
                        return false; //user can select not continue
                }
            }

            if (!colorpermitted)
            {
                if (fimpprops.PixelType != DbAcqCommon.Types.twnPixelType.TWPT_BW)
                {
                    dlgres = MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_ColorScanNotPermitted", "You are not permitted to scan in colour.\r\nDo you wish to continue to scan in black and white?"), errortitle, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);
                    if (dlgres == DialogResult.No)
                        return false; //user can select not continue
                    // The changed pixel type is also what the import uses, because the same object
                    // is passed on.
                    fimpprops.PixelType = DbAcqCommon.Types.twnPixelType.TWPT_BW;
                    colorpermittedatts = true;
                }
            }

            AbFrLoadIfSpecified();

            bfimportresult = fimpImageFileImport(acqsource, fimpprops, bibarcodeprops, abfrbarcodeprops, duplex, barcodes, singlepage, targetfolder, colorpermitted);

            if (!cachemode && colorpermittedatts)
                SaveProperties(acqsource, null, fimpprops, bibarcodeprops, abfrbarcodeprops);
            return bfimportresult;
        }

        private bool fimpImageFileImport(DbAcqCommon.AcqSource acqsource, DbAcqCommon.FileImportProps fimppros, DbAcqCommon.BIBarcodeProps bibarcodeprops, DbAcqCommon.AbFrBarcodeProps abfrbarcodeprops, bool duplex, bool barcodes, bool singlepage, string targetfolder, bool colorpermitted)
        {
            // Imports each chosen file with ImageHandler.CopyImage into PG-numbered files in the
            // target folder, one Page per frame produced. A frame may be discarded by the delete
            // threshold, and barcodes are read at once unless deferred. After each file the
            // progress advances and the file may be moved to the post-import folder. Returns false
            // on a copy failure or abort, with the outcome set.
            int frmbibarcodesimagecount = -1;
            frmdbacProgress frmsepbarcodesprog = null;
            m_dbfimpabort = false;
            // Single-page mode passes 1 to CopyImage, and batch mode passes -1.
            if (singlepage)
                frmbibarcodesimagecount = 1;
            BlackIceBarcodes.frmBarcodes frmbibarcodes = new BlackIceBarcodes.frmBarcodes();

            DbAcqCommon.Types.twnPixelType desiredtype = DbAcqCommon.Types.twnPixelType.TWPT_BW;
            desiredtype = fimppros.PixelType;
            m_fimpfileindex = 0;
            int pagecount = 0;

            DbAcqCommon.Types.ImageFormat imgformat;
            // Black and white imports TIFF files and any other pixel type imports JPG files.
            if (fimppros.PixelType == DbAcqCommon.Types.twnPixelType.TWPT_BW)
                imgformat = DbAcqCommon.Types.ImageFormat.IM_TIF;
            else
                imgformat = DbAcqCommon.Types.ImageFormat.IM_JPG;

            string filenamepath = acqsource.FileImportSource;
            if (!System.IO.Directory.Exists(filenamepath))
                m_fileimports = GetFileImportsCommonDialog(!singlepage, MessageFactory.GetString("DbAcquire_DbFileImport_Source", "File Import"), imgformat);
            else
                m_fileimports = GetFileImportsFromSpecifiedFolder(filenamepath, !singlepage, MessageFactory.GetString("DbAcquire_DbFileImport_Source", "File Import"), imgformat);
            if (m_fileimports == null)
                return false;
            if (m_fileimports.Length == 0)
                return false;
            // Single-page mode keeps only the first file of the sorted or selected list.
            if (singlepage == true)
            {
                string tmpfilename = m_fileimports[0];
                m_fileimports = null;
                m_fileimports = new string[1];
                m_fileimports[0] = tmpfilename;
            }

            if ((m_acqsource != null) && (UseProgressDialog(m_acqsource)))
            {
                frmsepbarcodesprog = new frmdbacProgress(frmdbacProgress.ProgressMode.PROG_FILEIMPORT);
                frmsepbarcodesprog.Caption = MessageFactory.GetString("DbAcquire_Progress_Importing_Title", "Import");
                frmsepbarcodesprog.MinValue = 0;
                frmsepbarcodesprog.MaxValue = m_fileimports.Length;
                frmsepbarcodesprog.Value = 0;
                frmsepbarcodesprog.InterventionAction += this.DbFimpProgressIntervention_Click;
                frmsepbarcodesprog.Show();
            }

            ScanningDoEvents();

            foreach (string extfimpfilename in m_fileimports)
            {
                DbAcqCommon.ImageHandler imageHandler = new DbAcqCommon.ImageHandler();
                // Recomputed for each source file, so numbering continues after files written for
                // earlier ones.
                int intfileindex = NextFileIndex(targetfolder);
                DbAcqCommon.Globals.LogEventMessage("fimpImageFileImport processing source file:" + extfimpfilename);
                if (!imageHandler.CopyImage(extfimpfilename, targetfolder, "PG", intfileindex, frmbibarcodesimagecount))
                {
                    if (frmsepbarcodesprog != null)
                    {
                        frmsepbarcodesprog.Hide();
                        frmsepbarcodesprog.Close();
                    }
                    m_acquireerrorstatus = ACQUIRED_ERROR;
                    m_acquireerrorstatusmsg = "File import failed to process an image";
                    return false;
                }

                int ixframe = 0;
                foreach (string fimpfilename in imageHandler.FileNames)
                {
                    Page pagename = new Page();
                    pagename.FrontFileName = fimpfilename;
                    pagename.SourceFileName = extfimpfilename;
                    
                    // A frame marked discarded loses its file name, which keeps it out of the
                    // later barcode pass and log file names.
                    pagename.FrontDiscarded = DbAcqCommon.Globals.DeleteFileOnThresholdBreach(fimppros.DeleteFrontPageEnabled, fimppros.FrontDeleteThreshold, fimpfilename);
                    if (pagename.FrontDiscarded)
                        pagename.FrontFileName = "";
                    DbAcqCommon.Globals.LogEventMessage("fimpImageFileImport generated file:" + fimpfilename + " discarded:" + pagename.FrontDiscarded);

                    if (frmsepbarcodesprog != null)
                    {
                        if (ixframe > 0)
                        {
                            // Percentage is computed from the form's current Value with integer
                            // arithmetic; Value 2 of MaxValue 5 gives 40.
                            int percht = Convert.ToInt32((frmsepbarcodesprog.Value * 100) / frmsepbarcodesprog.MaxValue);
                            string s1 = string.Format(MessageFactory.GetString("DbAcquire_Progress_Percent_Complete", "{0}% complete"), percht.ToString());
                            string s2 = string.Format(MessageFactory.GetString("DbAcquire_Progress_Multipage", "mult-page image index {0} of {1}"), (ixframe+1).ToString(), imageHandler.FileNames.Count.ToString());
                            frmsepbarcodesprog.UpdateProgress(pagecount, s1 + " - " + s2);
                        }
                    }
                    if (barcodes && (!acqsource.BarcodeDefer) && SepModuleBarcodeEnabled())
                    {
                        SepModuleGetBarcodeData(pagename.FrontFileName, bibarcodeprops, frmbibarcodes, abfrbarcodeprops, pagename.FrontBarcodes);
                        // Marked as read so SepModuleDetectBarcodes does not read it again after
                        // the import.
                        pagename.FrontBarcoded = true;
                    }
                    m_pages.Add(pagename);

                    System.Windows.Forms.Application.DoEvents();
                    // Checked after every frame so a long multi-page file can be stopped part way;
                    // pages already added stay in m_pages.
                    if (m_dbfimpabort)
                    {
                        if (frmsepbarcodesprog != null)
                        {
                            frmsepbarcodesprog.Hide();
                            frmsepbarcodesprog.Close();
                        }
                        m_acquireerrorstatus = ACQUIRED_ABORTED;
                        m_acquireerrorstatusmsg = "File import process has been aborted";
                        return false;
                    }
                    ixframe++;
                }

                pagecount++;
                if (frmsepbarcodesprog != null)
                    frmsepbarcodesprog.UpdateProgress(pagecount);
                System.Windows.Forms.Application.DoEvents();
                if (m_dbfimpabort)
                {
                    if (frmsepbarcodesprog != null)
                    {
                        frmsepbarcodesprog.Hide();
                        frmsepbarcodesprog.Close();
                    }
                    m_acquireerrorstatus = ACQUIRED_ABORTED;
                    m_acquireerrorstatusmsg = "File import process has been aborted";
                    return false;
                }
                // The source file is moved only after all its frames were processed.
                if (!string.IsNullOrEmpty(m_acqsource.PostImportSource))
                    CopyImportedFileToTarget(extfimpfilename, m_acqsource.PostImportSource);
                System.Windows.Forms.Application.DoEvents();

            }
            if (frmsepbarcodesprog != null)
            {
                frmsepbarcodesprog.Hide();
                frmsepbarcodesprog.Close();
            }
            return true;
        }
        private bool SepModuleBarcodeEnabled()
        {
            // True when the enabled module's settings turn barcode reading on; AbFr takes
            // precedence over BI. The settings of that module must have been loaded by
            // SepModuleLoadBarcodeProps.
            if (!BIEnabled() && !AbFrEnabled())
                return false;
            if (AbFrEnabled())
                return m_abfrbarcodeprops.BarcodeModuleEnabled;
            else
                return m_bibarcodeprops.BarcodeModuleEnabled;
        }
        private bool SepModuleBarcodeReverseSide()
        {
            // Same choice of module, reading the reverse-side setting.
            if (!BIEnabled() && !AbFrEnabled())
                return false;
            if (AbFrEnabled())
                return m_abfrbarcodeprops.BarcodeReverseSide;
            else
                return m_bibarcodeprops.BarcodeReverseSide;
        }
        internal bool AbFrEnabled()
        {
            // The AbFr module counts as enabled when its install folder is set in the machine
            // registry settings.
            string installfolderpath;
            installfolderpath = DbAcqCommon.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbAcquire\\Settings", "ABBYYDir", "");
            return !string.IsNullOrEmpty(installfolderpath);
        }
        internal bool BIEnabled()
        {
            // The BI module counts as enabled when its registry value is 1 or true in any case; a
            // missing value defaults to 0.
            string bistr = "";
            bistr = DbAcqCommon.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbAcquire\\Settings", "BlackIce1D", "0");
            return ((bistr == "1") || (bistr.ToUpper() == "TRUE"));
        }
        private void SepModuleGetBarcodeData(string filename, DbAcqCommon.BIBarcodeProps bibarcodeprops, BlackIceBarcodes.frmBarcodes frmbibarcodes, DbAcqCommon.AbFrBarcodeProps abfrbarcodeprops, List<Barcode> barcodes)
        {
            // Reads barcodes of one image into barcodes with the enabled module. AbFr needs the
            // engine loaded by AbFrLoadIfSpecified, and its absence is only logged. BI uses the
            // given form and the BI settings.
            if (AbFrEnabled())
            {
                if (m_abbyybarcodes != null)
                    AbFrGetBarcodes(filename, m_abbyybarcodes, abfrbarcodeprops, barcodes);
                else
                    DbAcqCommon.Globals.LogErrorMessage("Barcode extraction failed, Abbyy Finereader enabled, however has failed to load.");
            }
            else
            {
                frmbibarcodes.GetBarcodes(filename, bibarcodeprops.BarcodeType, bibarcodeprops.DilationSize, bibarcodeprops.MinimalBarNumber, bibarcodeprops.MinimalSideLengthRatio, bibarcodeprops.MaxDistanceRatio, bibarcodeprops.EnlargePercent, bibarcodeprops.MaxAngleDifference);
                BIGetBarcodes(frmbibarcodes, barcodes);
            }
        }
        private void AbFrLoadIfSpecified()
        {
            // Creates a new engine on each call, pointing it at the configured folder; on load
            // failure the field is null.
            if (AbFrEnabled())
            {
                string abbyyfolder = DbAcqCommon.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbAcquire\\Settings", "ABBYYDir", "");
                DbAcqCommon.Globals.AppendTrailingDirSeparators(ref abbyyfolder);
                m_abbyybarcodes = new DbAcqCommon.AbFrEngine();
                m_abbyybarcodes.EngineDir = abbyyfolder;
                if (!m_abbyybarcodes.LoadEngine())
                    m_abbyybarcodes = null;
            }
        }

        private void AbFrGetBarcodes(string filename, DbAcqCommon.AbFrEngine abbyybarcodes, DbAcqCommon.AbFrBarcodeProps abfrbarcodeprops, List<Barcode> barcodes)
        {
            // Sets the barcode type, extracts from the file, and converts the parallel value,
            // type, left and top lists into Barcode objects.
            int bcidx = 0;
            List<string> outvalues = new List<string>();
            List<string> outtypes = new List<string>();
            List<int> outleft = new List<int>();
            List<int> outtop = new List<int>();

            abbyybarcodes.BarcodeType = abfrbarcodeprops.BarcodeType;
            abbyybarcodes.ExtractBarcodes(filename, ref outvalues, ref outtypes, ref outleft, ref outtop);
            foreach (string value in outvalues)
            {
                Barcode barcode = new Barcode();
                barcode.RecognitionSource = DbAcqCommon.Types.BarcodeDetectSource.BC_ABBYY;
                barcode.Value = value;
                barcode.Type = outtypes[bcidx];
                barcode.Left = outleft[bcidx];
                barcode.Top = outtop[bcidx];
                barcodes.Add(barcode);
                bcidx++;
            }
        }

        internal void fimpDeviceSettings(DbAcqCommon.AcqSource acqsource, DbAcqCommon.FileImportProps fimpprops, bool colorpermitted, bool savechanges)
        {
            // Shows the file import settings dialog and saves DbFileImport.xml on OK when
            // savechanges is set.
            string errormessage = "";

            frmdbacFileImportProps frmFileImportProps = new frmdbacFileImportProps(acqsource, fimpprops);
            frmFileImportProps.ShowDialog();
            if (frmFileImportProps.OKClicked)
            {
                if (savechanges)
                    fimpprops.SaveXML(acqsource.Folder + "DbFileImport.xml", ref errormessage);
            }
        }
        internal void fimpDeviceData(DbAcqCommon.FileImportProps fimpprops, ref string description)
        {
            // RGB shows as colour, gray as grayscale, and any other pixel type as black and white.
            string val = "";
            if (fimpprops.PixelType == DbAcqCommon.Types.twnPixelType.TWPT_RGB)
                val = MessageFactory.GetString("DbAcquire_Color", "Color");
            else if (fimpprops.PixelType == DbAcqCommon.Types.twnPixelType.TWPT_GRAY)
                val = MessageFactory.GetString("DbAcquire_Grayscale", "Grayscale");
            else
                val = MessageFactory.GetString("DbAcquire_Black_and_White", "Black and white");
            description = val;
        }

        private void LogBarcodes(string filename, List<Barcode> barcodes)
        {
            // Appends the barcode count, then value, recognition source, type and position of each
            // barcode, numbered from 1.
            int barcodecnt = 1;
            System.IO.File.AppendAllText(filename, "Barcode Count:" + barcodes.Count + "\r\n");
            foreach (Barcode barcode in barcodes)
            {
                System.IO.File.AppendAllText(filename, "Barcode" + barcodecnt + " Value:" + barcode.Value + "\r\n");
                System.IO.File.AppendAllText(filename, "Barcode" + barcodecnt + " Recognition source:" + barcode.RecognitionSource + "\r\n");
                System.IO.File.AppendAllText(filename, "Barcode" + barcodecnt + " Type:" + barcode.Type + "\r\n");
                System.IO.File.AppendAllText(filename, "Barcode" + barcodecnt + " Left:" + barcode.Left + "\r\n");
                System.IO.File.AppendAllText(filename, "Barcode" + barcodecnt + " Top:" + barcode.Top + "\r\n");
                barcodecnt++;
            }
        }

        private void LogAcquiredPages(string filename)
        {
            // Appends one block per page of m_pages to the log, headed with the local time. The
            // en-GB culture is used for the date text, falling back to the culture
            // CreateSpecificCulture returns for an empty name. Write errors are logged and the
            // rest of the block is skipped.
            int pagecnt = 1;
            DateTime currdatetime = System.DateTime.Now;
            System.Globalization.CultureInfo culinf = null;
            try
            {
                culinf = System.Globalization.CultureInfo.CreateSpecificCulture("en-GB");
            }
            catch
            {
                culinf = System.Globalization.CultureInfo.CreateSpecificCulture("");
            }
            string strcurrdatetime = currdatetime.ToString("dd/MM/yyyy hh:mm:ss", culinf);
            try
            {
                System.IO.File.AppendAllText(filename, "##### Start of Acquisition Results " + strcurrdatetime + " #####\r\n");
                foreach (Page pg in m_pages)
                {
                    System.IO.File.AppendAllText(filename, "## Page " + pagecnt + " ##\r\n");
					if (!string.IsNullOrEmpty(pg.SourceFileName))
						System.IO.File.AppendAllText(filename, "Source file import name:" + pg.SourceFileName + "\r\n");
					if (pg.FrontDiscarded)
						System.IO.File.AppendAllText(filename, "Front has been discarded\r\n");
					else
					{
						System.IO.File.AppendAllText(filename, "Front file name:" + pg.FrontFileName + "\r\n");
						LogBarcodes(filename, pg.FrontBarcodes);
					}
					// A back side with no file name is logged only when it was discarded, so
					// single-sided pages add no back line.
					if (string.IsNullOrEmpty(pg.BackFileName))
					{
						if (pg.BackDiscarded)
							System.IO.File.AppendAllText(filename, "Back has been discarded\r\n");
					}
					else
                    {
                        System.IO.File.AppendAllText(filename, "Back file name:" + pg.BackFileName + "\r\n");
                        LogBarcodes(filename, pg.BackBarcodes);
                    }
                    pagecnt++;
                }
                System.IO.File.AppendAllText(filename, "##### End of Acquisition Results #####\r\n");
            }
			catch (Exception ex)
			{
				DbAcqCommon.Globals.LogErrorMessage(ex.ToString());					
			}
        }
        #endregion

        private void backgroundWorker1_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {

        }


        #region TWAIN connectivity methods
        internal bool twnLoad()
        {
            // Tests TWAIN loading on a temporary form, leaving m_frmTWAIN untouched, and tells the
            // user when TWAIN is not available.
            bool retval = false;

            DbTWAIN.frmTWAIN m_frmTWAINTemp = new DbTWAIN.frmTWAIN();
            retval = m_frmTWAINTemp.LoadTWAIN();
            if (!retval)
                MessageBox.Show(MessageFactory.GetString("DbAcquire_Err_TWAIN_NotAvailable", "TWAIN image acquisition is not available"), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            return retval;
        }

        internal void twnDeviceData(DbAcqCommon.TWAINProps twainprops, ref string description)
        {
            // Joins page size, resolution and colour mode, each shown as default when its default
            // flag is set.
            string pgsize = "";
            string resval = "";
            string clrmode = "";
            
            if (twainprops.DefaultPageSize)
                pgsize = MessageFactory.GetString("DbAcquire_PageSize_Prompt", "Page size:") + MessageFactory.GetString("DbAcquire_Default", "default");
            if (!twainprops.DefaultPageSize)
                pgsize = MessageFactory.GetString("DbAcquire_PageSize_Prompt", "Page size:") + twainprops.PageSize.ToString();
            if (twainprops.DefaultResolution)
                resval = MessageFactory.GetString("DbAcquire_Resolution_Prompt", "Resolution:") + MessageFactory.GetString("DbAcquire_Default", "default");
            if (!twainprops.DefaultResolution)
                resval = MessageFactory.GetString("DbAcquire_Resolution_Prompt", "Resolution:") + twainprops.Resolution.ToString();
            if (twainprops.DefaultPixelType)
                clrmode = MessageFactory.GetString("DbAcquire_Default_Color_Mode", "Default color mode");
            if (!twainprops.DefaultPixelType)
            {
                if (twainprops.PixelType == DbAcqCommon.Types.twnPixelType.TWPT_RGB)
                    clrmode = MessageFactory.GetString("DbAcquire_Color", "Color");
                else if (twainprops.PixelType == DbAcqCommon.Types.twnPixelType.TWPT_GRAY)
                    clrmode = MessageFactory.GetString("DbAcquire_Grayscale", "Grayscale");
                else
                    clrmode = MessageFactory.GetString("DbAcquire_Black_and_White", "Black and white");
            }
            description = pgsize + ", " + resval + ", " + clrmode;
        }

        internal void twnDeviceSettings(DbAcqCommon.AcqSource acqsource, DbAcqCommon.TWAINProps twainprops, bool colorpermitted, bool bsavechanges)
        {
            // Releases any reserved kfx device first, then shows the TWAIN settings dialog with
            // the current TWAIN form.
            string errormessage = "";

            UnconnectCurrentDevice();

            frmdbacTWAINProps frmTWAINProps = new frmdbacTWAINProps(m_frmTWAIN, acqsource, twainprops);
            frmTWAINProps.ShowDialog();
            if (frmTWAINProps.OKClicked)
            {
                if (bsavechanges)
                    twainprops.SaveXML(acqsource.Folder + "DbTWAIN.xml", ref errormessage);
            }
        }

        private bool twnImageAcquire(DbAcqCommon.AcqSource acqsource, ref DbAcqCommon.TWAINProps twainprops, ref DbAcqCommon.BIBarcodeProps bibarcodeprops, ref DbAcqCommon.AbFrBarcodeProps abfrbarcodeprops, bool duplex, bool barcodes, bool singlepage, string targetfolder, bool colorpermitted, bool cachemode, bool showdialog)
        {
            // TWAIN acquisition. It releases any kfx reservation, loads the TWAIN settings unless
            // cached, optionally shows the configuration dialog, then runs a fresh DbTWAIN form
            // modally. The form raises PageEnd2 for each page side, which ProcessPageEndEvent
            // records. Settings edited on the form are saved when not in cache mode.
            string errormessage = "";
			DbAcqCommon.Globals.LogEventMessage("Executing DbTWAIN");

            UnconnectCurrentDevice();

            // The caller passes m_twainprops by reference, so this test and the assignment below
            // act on the same field.
            if (!cachemode || (m_twainprops == null))
            {
                twainprops = new DbAcqCommon.TWAINProps();
                twainprops.LoadXML(acqsource.Folder + "DbTWAIN.xml", ref errormessage);
            }

            if (cachemode)
            {
                if (showdialog)
                {

                    frmdbacScanSourceConfig frm = new frmdbacScanSourceConfig(this, acqsource, frmdbacScanSourceConfig.OperationTypes.OP_ACQUIRE);
                    frm.DeviceSettingsDirty = m_devicesettingsdirty;
                    frm.TargetFolder = targetfolder;
                    frm.ColorPermitted = colorpermitted;
                    frm.AcqSource = acqsource;
                    frm.TwainProps = twainprops;
                    frm.BiBarcodeProps = bibarcodeprops;
                    frm.AbFrBarcodeProps = abfrbarcodeprops;
                    frm.ShowDialog();
                    ScanningDoEvents();
                    m_devicesettingsdirty = frm.DeviceSettingsDirty;
                    bool okclicked = frm.OKClicked;
                    frm.Close();
                    if (!okclicked)
                        return false; //user can select not continue
                }
            }

            // Read by ProcessPageEndEvent for each page of this run.
            m_twbarcodes = barcodes;

            AbFrLoadIfSpecified();

            // Numbering continues after the highest PG file in the target folder and is handed to
            // the form as IndexStart.
            m_acquireoutfileidx = NextFileIndex(targetfolder);

            if (m_frmTWAIN != null)
                m_frmTWAIN = null;

            // A new form for each run, so only this run's PageEnd2 handler is attached.
            m_frmTWAIN = new DbTWAIN.frmTWAIN();
            m_frmTWAIN.PageEnd2 += new DbTWAIN.PageEnd2(frmTWAIN_PageEnd2);
            m_frmTWAIN.Enabled = true;
            // Placed off screen and minimised; showing it modally runs the acquisition itself
            // through AUTO_ACQUIRE.
            m_frmTWAIN.Left = 10000;
            m_frmTWAIN.WindowState = FormWindowState.Minimized;

            m_frmTWAIN.AcqSource = acqsource;
            // The form searches for barcodes itself only when a module is enabled and barcodes
            // were requested.
            m_frmTWAIN.BarcodeSearch = ((BIEnabled() || AbFrEnabled()) && barcodes);
            m_frmTWAIN.BIBarcodeProps = bibarcodeprops;
            m_frmTWAIN.TWAINProps = twainprops;
            m_frmTWAIN.Duplex = duplex;
            m_frmTWAIN.SinglePage = singlepage;
            m_frmTWAIN.TargetFolder = targetfolder;
            m_frmTWAIN.ColorPermitted = colorpermitted;
            m_frmTWAIN.IndexStart = m_acquireoutfileidx;
            m_frmTWAIN.AutoExecute = DbTWAIN.frmTWAIN.AutoExecuteType.AUTO_ACQUIRE;
            m_frmTWAIN.ShowDialog();
            if (!cachemode && m_frmTWAIN.PropsEdited)
            {
                SaveProperties(acqsource, twainprops, null, bibarcodeprops, abfrbarcodeprops);
            }
            return true;
        }

        internal bool twnAvailable()
        {
            // Each of these TWAIN helpers replaces m_frmTWAIN with a new form before using it.
            m_frmTWAIN = new DbTWAIN.frmTWAIN();
            return m_frmTWAIN.LoadTWAIN();
        }
        internal bool twnSelectSource()
        {
            m_frmTWAIN = new DbTWAIN.frmTWAIN();
            return m_frmTWAIN.SelectSource();
        }
        internal bool twnSelectSource(string name)
        {
            m_frmTWAIN = new DbTWAIN.frmTWAIN();
            return m_frmTWAIN.SelectSource(name);
        }
        internal bool twnGetSources(ArrayList sources)
        {
            m_frmTWAIN = new DbTWAIN.frmTWAIN();
            return m_frmTWAIN.GetSources(sources);
        }
        internal bool twnGetDefaultSource(ref string name)
        {
            m_frmTWAIN = new DbTWAIN.frmTWAIN();
            return m_frmTWAIN.GetDefaultSource(ref name);
        }

        private void frmTWAIN_PageEnd2(string filename, bool back, bool deleted)
        {
            // Forwards the TWAIN form's page event to the shared handler.
            ProcessPageEndEvent(filename, back, deleted);
        }

        private void ProcessPageEndEvent(string filename, bool back, bool deleted)
        {
            // A front side creates a new Page and a back side fills the current one. With barcodes
            // requested, AbFr reads the file here unless deferred or switched off, with reverse
            // sides needing their own setting. Otherwise the results the TWAIN form found are
            // copied. Each side is marked as read either way, so the later barcode pass skips
            // TWAIN pages.
            if (!back)
            {
                m_acquiredpage = new Page();
                m_pages.Add(m_acquiredpage);
                if (deleted)
                    m_acquiredpage.FrontDiscarded = true;
                else
                    m_acquiredpage.FrontFileName = filename;
                if (m_twbarcodes)
                {
                    if (AbFrEnabled())
                    {
                        if (!m_acqsource.BarcodeDefer && m_abfrbarcodeprops.BarcodeModuleEnabled)
                            SepModuleGetBarcodeData(filename, null, null, m_abfrbarcodeprops, m_acquiredpage.FrontBarcodes);
                    }
                    else
                        twBIGetBarcodes(m_frmTWAIN, m_acquiredpage.FrontBarcodes);
                }
                m_acquiredpage.FrontBarcoded = true;
            }
            else
            {
                if (deleted)
                    m_acquiredpage.BackDiscarded = true;
                else
                    m_acquiredpage.BackFileName = filename;
                if (m_twbarcodes)
                {
                    if (AbFrEnabled())
                    {
                        if ((!m_acqsource.BarcodeDefer && m_abfrbarcodeprops.BarcodeModuleEnabled) && m_abfrbarcodeprops.BarcodeReverseSide)
                            SepModuleGetBarcodeData(filename, null, null, m_abfrbarcodeprops, m_acquiredpage.BackBarcodes);
                    }
                    else
                        twBIGetBarcodes(m_frmTWAIN, m_acquiredpage.BackBarcodes);
                }
                m_acquiredpage.BackBarcoded = true;
            }
        }

        internal bool UnconnectCurrentDevice()
        {
            // Releases the kfx device reservation if the controls exist and hold one. Returns the
            // release result, or true when there was nothing to release.
            bool retvalue = true;
            DbAcqCommon.Globals.LogEventMessage("Calling UnconnectCurrentDevice.");
            if (axKScan1 != null)
            {
                if (axKScan1.DeviceReserved)
                {
                    DbAcqCommon.Globals.LogEventMessage("About to unreserve any connected device.");
                    retvalue = kfxAction(KScanLib.enumAction.KS_RSRVRELEASE);
                    DbAcqCommon.Globals.LogEventMessage("Unreserve operation returned " + retvalue.ToString());
                }
            }
            return retvalue;
        }
        #endregion

        #region Component Designer generated code
        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Also releases the reserved device and unloads the AbFr engine when disposing
            // explicitly.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            if (disposing)
            {
                UnconnectCurrentDevice();
                if (m_abbyybarcodes != null)
                    m_abbyybarcodes.UnloadEngine();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.FileName = "openFileDialog1";

        }
        #endregion

    }
}
