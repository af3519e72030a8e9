using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Data;
using System.Timers;
using System.IO;

namespace DbAcquire
{
	/// <summary>
	/// Dialog that edits one acquisition source. OP_PROPERTIES reloads settings from the source
	/// folder and saves them on OK. OP_ACQUIRE shows type, channel and driver read-only and
	/// relabels OK as Scan; its changes are saved only through Save Settings. Slow work is deferred
	/// to timer1 ticks.
	/// </summary>
	internal class frmdbacScanSourceConfig : System.Windows.Forms.Form
	{
		/// <summary>
		/// Placeholder shown when no channel or driver is stored or none can be listed.
		/// RecordTWAINDriverName will not copy it into the TWAIN driver name.
		/// </summary>
		const string unspecified_const = "<unspecified>";
		private DbImageAcquire m_acquire = null;
        private System.Windows.Forms.Label lblAcquireType;
        private System.Windows.Forms.TextBox txtFileImport;
        private System.Windows.Forms.Label lblFileImport;
        private System.Windows.Forms.Button cmdOK;
        private System.Windows.Forms.Button cmdCancel;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.Label lblSourceName;
        private System.Windows.Forms.Label lblKofaxChannel;
        private System.Windows.Forms.ComboBox cbKofaxChannel;
        private System.Windows.Forms.Button btnDeviceProperties;
        private System.Windows.Forms.Button btnStorageFormat;
        private System.Windows.Forms.Button btnBarcodes;
        private System.Windows.Forms.Button btnDeskew;
        private System.Windows.Forms.Button btnBBRemoval;
        private System.Windows.Forms.Button btnDeshade;
        private System.Windows.Forms.Button btnDespeckle;
        private System.Windows.Forms.Button btnEdgeEnhance;
        private System.Windows.Forms.Button btnLineRemoval;
        private System.Windows.Forms.Button btnStreakRemoval;
        private System.Windows.Forms.Label lblDeviceProperties;
        private System.Windows.Forms.Label lblDeskew;
        private System.Windows.Forms.Label lblBBRemoval;
        private System.Windows.Forms.Label lblDeshade;
        private System.Windows.Forms.Label lblDespeckle;
        private System.Windows.Forms.Label lblEdgeEnhance;
        private System.Windows.Forms.Label lblLineRemoval;
        private System.Windows.Forms.Label lblStreakRemoval;
        private System.Windows.Forms.Label lblStorageFormat;
        private System.Windows.Forms.Label lblBarcodes;
        private System.Windows.Forms.ComboBox cbAcquireType;
        private System.Windows.Forms.ErrorProvider errorProvider1;
        private System.Windows.Forms.FolderBrowserDialog folderBrowserDialog1;
        private System.Windows.Forms.Button btnBrowse;
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.Button btnAdvanced;
        private System.Windows.Forms.Label lblTWAINSource;
        private System.Windows.Forms.ComboBox cbTWAINSource;
        private System.Windows.Forms.Button cmdSave;
        private System.Windows.Forms.TextBox txtTWAINSource;
        private System.Windows.Forms.TextBox txtKofaxChannel;
        private System.Windows.Forms.TextBox txtAcquireType;
        private System.Windows.Forms.Button cmdPreview;
        private System.Windows.Forms.Label lblPostImport;
        private System.Windows.Forms.TextBox txtPostImport;
        private System.Windows.Forms.Button btnPostImportBrowse;
        private System.ComponentModel.IContainer components = null;

        public enum OperationTypes { OP_PROPERTIES, OP_ACQUIRE };
        private string m_importfolder = "";
        private string m_postimportfolder = "";

        private DbAcqCommon.AcqSource m_acqsource = null;
        /// <summary>
        /// Snapshot taken in the constructor before any edits; it tells a rename apart from keeping
        /// the original name.
        /// </summary>
        private DbAcqCommon.AcqSource m_acqsourceorig = null;

        private bool m_colorpermitted = false;

        private string errortitle = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Title", "DbAcquire");

        private enum TimerMode { TIMER_ONSHOWN, TIMER_ONACQUIRETYPESELECTEDINDEXCHANGED, TIMER_ONKOFAXCHANNELSELECTEDINDEXCHANGED};

        /// <summary>
        /// True only while OnFormShown runs; handlers check it to ignore the changes made while
        /// filling controls.
        /// </summary>
        private bool m_formshowing = false;
        /// <summary>
        /// Set while one of the deferred combo handlers runs, so the name text it generates is not
        /// taken as a user edit.
        /// </summary>
        private bool m_cbacquiretypeindexchangedon = false;
        private bool m_cbkofaxindexchangeddon = false;
        private bool m_createnew = false;
        /// <summary>
        /// Set once the user types in the name; it stops ApplyNewName from overwriting the name.
        /// </summary>
        private bool m_sourcenameisdirty = false;
        private bool m_advexpanded = false;

        private bool m_loaded = false;
        /// <summary>
        /// Re-entry guard while a device, settings or preview dialog is open; a second click during
        /// it is ignored.
        /// </summary>
        private bool m_deviceprocessing = false;
        private DbAcqCommon.FileImportProps m_fimpprops = null;
        private DbAcqCommon.TWAINProps m_twainprops = null;
        private DbAcqCommon.BIBarcodeProps m_bibarcodeprops = null;
        private DbAcqCommon.AbFrBarcodeProps m_abfrbarcodeprops = null;

        private bool m_devicesettingsdirty = false;

        private string m_targetfolder = "";

        /// <summary>
        /// Decides which deferred action the next timer1 tick performs; a later arming overwrites
        /// an earlier one.
        /// </summary>
        private TimerMode m_timermode = TimerMode.TIMER_ONSHOWN;

        /// <summary>
        /// Each list is filled once per dialog; switching the type away and back does not refill
        /// it.
        /// </summary>
        private bool m_kofaxchannelsloaded = false;
        private bool m_twainsourcesloaded = false;

        /// <summary>
        /// True while code sets the channel combo, so its SelectedIndexChanged does not schedule a
        /// reconnect.
        /// </summary>
        private bool m_oncbkofaxchannelchange = false;

		/// <summary>
		/// The control setup calls run before m_acquire and m_acqsource are assigned. They only
		/// touch controls, and while m_loaded is false ControlsVisibility and ControlsLayout never
		/// read the source. acqsource must not be null, since Copy is called on it. The copy keeps
		/// the name as it was on entry, for the duplicate-name check in cmdOK_Click.
		/// </summary>
		public frmdbacScanSourceConfig(DbImageAcquire acquire, DbAcqCommon.AcqSource acqsource,OperationTypes operationmode)
		{
			InitializeComponent();
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
            m_operationmode = operationmode;
            GeneralControlsEnabled(true);
            OperationModeControlsStatus();
            ControlsVisibility();
            ControlsLayout();
            m_acquire = acquire;
            m_acqsource = acqsource;
            m_acqsourceorig = m_acqsource.Copy();
		}

        public string TargetFolder
        {
            get { return m_targetfolder; }
            set { m_targetfolder = value; }
        }

        public bool DeviceSettingsDirty
        {
            get { return m_devicesettingsdirty; }
            set { m_devicesettingsdirty = value; }
        }

        public DbAcqCommon.FileImportProps FimpProps
        {
            get { return m_fimpprops; }
            set { m_fimpprops = value; }
        }

        public DbAcqCommon.TWAINProps TwainProps
        {
            get { return m_twainprops; }
            set { m_twainprops = value; }
        }

        public DbAcqCommon.BIBarcodeProps BiBarcodeProps
        {
            get { return m_bibarcodeprops; }
            set { m_bibarcodeprops = value; }
        }

        public DbAcqCommon.AbFrBarcodeProps AbFrBarcodeProps
        {
            get { return m_abfrbarcodeprops; }
            set { m_abfrbarcodeprops = value; }
        }

        public string ImportFolder
        {
            get { return m_importfolder; }
            set { m_importfolder = value; }
        }

        public string PostImportFolder
        {
            get { return m_postimportfolder; }
            set { m_postimportfolder = value; }
        }

        public bool CreateNew
        {
            get { return m_createnew; }
            set { m_createnew = value; }
        }

        public bool ColorPermitted
        {
            get { return m_colorpermitted; }
            set { m_colorpermitted = value; }
        }

        public bool OKClicked
        {
            get { return m_okclicked; }
            set { m_okclicked = value; }
        }

        public string SourceName
        {
            get { return m_sourcename; }
            set { m_sourcename = value; }
        }

        public DbAcqCommon.AcqSource AcqSource
        {
            get { return m_acqsource; }
            set { m_acqsource = value; }
        }

        // Looks for general terms like "DbTWAIN", "Kofax" and "File Import".
        // We are purposely uppercasing the match to compensate for any
        // developer mistakes in case.
        private string AquireSourceNameFromSourceDisplayName(string strdisplayname)
        {
            // Anything that matches neither the TWAIN nor the File Import display name maps to
            // "KOFAX", including an empty string. A null argument throws on ToUpper. Results are
            // uppercased, so callers compare against uppercased constants.
            if (strdisplayname.ToUpper() == ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_AcquireType_TWAIN", "TWAIN").ToUpper())
                return "DbTWAIN".ToUpper();
            else if (strdisplayname.ToUpper() == ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_AcquireType_FileImport", "File Import").ToUpper())
                return "DbFileImport".ToUpper();

            // Default value here will be the Kofax source
            return "Kofax".ToUpper();
        }

        // Similarly to the previous function, this will look for the general
        // terms of the sources and return the display name that is specified
        // per language
        private string AquireSourceDisplayNameFromSourceName(string strname)
        {
            // Returns the display name uppercased. Assigning it to the DropDownList combo still
            // selects the item, because ComboBox text matching ignores case. Any unrecognized name
            // maps to the Kofax display name.
            if (strname.ToUpper() == "DbTWAIN".ToUpper())
                return ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_AcquireType_TWAIN", "TWAIN").ToUpper();
            else if (strname.ToUpper() == "DbFileImport".ToUpper())
                return ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_AcquireType_FileImport", "File Import").ToUpper();

            // Default value here will be the Kofax source
            return ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_AcquireType_Kofax", "Kofax").ToUpper();
        }

        /// <summary>
        /// Applies the choices saved by SaveConnectionDetails, and only to a new source; an edited
        /// source is left alone. A stored Kofax or TWAIN mode applies only if that subsystem is
        /// available; otherwise the type passed in stays. The stored channel name is applied
        /// whatever the mode. Comparisons ignore case.
        /// </summary>
        public void SetAquisitionDefaults()
        {
            string recordedacquire = "";
            string recordedchannel = "";

            if (!m_createnew)
                return;

            recordedacquire = DbAcqCommon.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\Contoso\\DbAcquire\\Settings", "AquireMode", "");
            if (recordedacquire.ToUpper() == "Kofax".ToUpper())
            {
                if (m_acquire.KfxAvailable())
                    m_acqsource.AcquistionType = DbAcqCommon.Types.AcquisitionType.ACQUIRE_KOFAX;
            }
            else
                if (recordedacquire.ToUpper() == "DbTWAIN".ToUpper())
                {
                    if (m_acquire.twnAvailable())
                        m_acqsource.AcquistionType = DbAcqCommon.Types.AcquisitionType.ACQUIRE_TWAIN;
                }
                else
                    if (recordedacquire.ToUpper() == "DbFileImport".ToUpper())
                    {
                        m_acqsource.AcquistionType = DbAcqCommon.Types.AcquisitionType.ACQUIRE_FILEIMPORT;
                    }

            recordedchannel = DbAcqCommon.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\Contoso\\DbAcquire\\Settings", "KofaxChannel", "");
            if (!string.IsNullOrEmpty(recordedchannel))
                m_acqsource.KofaxChannelName = recordedchannel;
        }

        /// <summary>
        /// Stores the chosen type as the default for the next new source, only when creating: the
        /// channel for Kofax, the driver for TWAIN. The strings "Kofax", "DbTWAIN" and
        /// "DbFileImport" must stay equal, ignoring case, to the ones SetAquisitionDefaults
        /// compares against. LoadTwainProps reads "TWAINSource" back.
        /// </summary>
        private void SaveConnectionDetails()
        {
            if (!m_createnew)
                return;

            if (m_acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQUIRE_KOFAX)
            {
                DbAcqCommon.RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\Contoso\\DbAcquire\\Settings", "AquireMode", "Kofax");
                DbAcqCommon.RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\Contoso\\DbAcquire\\Settings", "KofaxChannel", m_acqsource.KofaxChannelName);
            }

            if (m_acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQUIRE_TWAIN)
            {
                DbAcqCommon.RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\Contoso\\DbAcquire\\Settings", "AquireMode", "DbTWAIN");
                // m_twainprops is loaded by LoadTwainProps when TWAIN was connected. cmdOK_Click
                // calls RecordTWAINDriverName before this, so the selected driver is what gets
                // stored.
                DbAcqCommon.RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\Contoso\\DbAcquire\\Settings", "TWAINSource", m_twainprops.DeviceDriverName);
            }

            if (m_acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQUIRE_FILEIMPORT)
            {
                DbAcqCommon.RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\Contoso\\DbAcquire\\Settings", "AquireMode", "DbFileImport");
            }
        }

		private void frmdbacScanSourceConfig_Shown(object sender, System.EventArgs e)
		{
            // No loading happens here. The handler only arms timer1, so Shown returns and the
            // dialog can paint before device connection starts on the tick. The designer leaves
            // Interval at the WinForms default of 100 ms.
            m_timermode = TimerMode.TIMER_ONSHOWN;
            timer1.Enabled = true;
		}

        /// <summary>
        /// Runs the work deferred from Shown and from the two combo handlers. The timer is switched
        /// off first so each arming gives exactly one tick. Only one mode is held, so if both
        /// combos change before the tick, only the last-set mode runs. m_loaded is set only after
        /// the first OnFormShown pass, and only from then on do ControlsVisibility and
        /// ControlsLayout show and place controls.
        /// </summary>
        private void timer1_Tick(object sender, System.EventArgs e)
        {
            timer1.Enabled = false;
            if (m_timermode == TimerMode.TIMER_ONSHOWN)
            {
                // m_formshowing makes the combo SelectedIndexChanged handlers and the name-edit
                // tracking ignore the changes OnFormShown makes while filling the controls.
                // Without it, filling the lists would re-arm the timer, and the generated name
                // would count as typed by the user.
                m_formshowing = true;
                WaitCursorEnabled(true);
                OnFormShown(sender, e);
                WaitCursorEnabled(false);
                m_formshowing = false;
                m_loaded = true;

                // Visibility must run before layout, because ControlsLayout reads
                // txtPostImport.Visible and btnStreakRemoval.Visible to place rows and size the
                // form.
                ControlsVisibility();
                ControlsLayout();
            }
            else
            {
                if (m_timermode == TimerMode.TIMER_ONACQUIRETYPESELECTEDINDEXCHANGED)
                {
                    WaitCursorEnabled(true);
                    OnAcquireTypeSelectedIndexChanged();
                    ControlsVisibility();
                    ControlsLayout();
                    WaitCursorEnabled(false);
                }
                else
                {
                    if (m_timermode == TimerMode.TIMER_ONKOFAXCHANNELSELECTEDINDEXCHANGED)
                    {
                        WaitCursorEnabled(true);
                        OnKofaxChannelSelectedIndexChanged();
                        ControlsVisibility();
                        ControlsLayout();
                        WaitCursorEnabled(false);
                    }
                }
            }
        }

        /// <summary>
        /// Generates a default name for a new source until the user has typed in the name box. The
        /// name is the localized default for the type plus the next occurrence number. For example,
        /// if GetAcquisitionSourceOccurences returns 2 for "File Import Source", the box gets "File
        /// Import Source(3)". A Kofax source gets the file-import or the scanning default,
        /// depending on m_acqsource.FileImport.
        /// </summary>
        private void ApplyNewName()
        {
            string strnewtype;
            int occurance;
            if (!m_createnew)
                return;

            if (!m_sourcenameisdirty)
            {
                if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "Kofax".ToUpper())
                {
                    if (m_acqsource.FileImport)
                        strnewtype = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Kofax_FileImport_Source_Default", "Kofax File Import Source");
                    else
                        strnewtype = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Kofax_Scan_Source_Default", "Kofax Scanning Source");
                }
                else
                    if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "DbTWAIN".ToUpper())
                        strnewtype = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_TWAIN_Source_Default", "Twain Scanning Source");
                    else
                        strnewtype = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_FileImport_Source_Default", "File Import Source");
                occurance = m_acquire.GetAcquisitionSourceOccurences(strnewtype);
                txtName.Text = strnewtype + "(" + (occurance + 1) + ")";
                TrySelectActiveControl(txtName);
            }
        }

        /// <summary>
        /// Focus is best-effort; any exception from setting ActiveControl is ignored.
        /// </summary>
        private void TrySelectActiveControl(Control ctl)
        {
            try
            {
                this.ActiveControl = ctl;
            }
            catch
            {
            }
        }

        string m_sourcename = "";

        private void OnFormShown(object sender, System.EventArgs e)
        {
            if (m_acqsource == null)
            {
                MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Err_NoSource", "No acquisition source provided."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                Close();
            }
            
            txtName.Text = AcqSource.Name;
            txtFileImport.Text = AcqSource.FileImportSource;

            // For a new source, a folder set by the caller replaces the one stored on the source.
            // An empty value keeps the stored one.
            if (m_createnew && !string.IsNullOrEmpty(m_importfolder))
                txtFileImport.Text = m_importfolder;

            txtPostImport.Text = AcqSource.PostImportSource;

            if (m_createnew && !string.IsNullOrEmpty(m_postimportfolder))
                txtPostImport.Text = m_postimportfolder;
            
            
            // Types are listed before SelectAcquireType so the stored type has an item to match.
            // Everything below branches on cbAcquireType.Text, so this selection must come first.
            LoadAcquireTypes();
            SelectAcquireType();
            SetControlText(txtAcquireType, cbAcquireType.Text);

            DisplayKofaxChannels();
            SetControlText(txtKofaxChannel, cbKofaxChannel.Text);

            // Disables the device buttons and shows "Waiting ..." until the connect below returns
            // and DeviceControlsStatus(true) queries the real status.
            DeviceControlsStatus(false);

            // Will want to connect, load and in some cases (kofax and twain)
            // may want to check capabilities so that we can narrow down the selection of
            // child property windows in the interface.
            RecordScanSource(m_acqsource);
			// RecordScanSource above copies the selected type and channel into m_acqsource so the
			// connect uses them. Connecting also creates and loads m_twainprops, which
			// DisplayTWAINSources reads for the stored driver, so the TWAIN list has to be filled
			// after this call.
			ConnectToSource();

            DisplayTWAINSources();
            SetControlText(txtTWAINSource, cbTWAINSource.Text);

            DeviceControlsStatus(true);
            
            ActionButtonsEnabled(true);            
            
            // Naming runs last so it sees the final acquire type and the FileImport flag that
            // ConnectToSource may have set.
            ApplyNewName();
        }

        /// <summary>
        /// Null or empty text leaves the control unchanged, so a read-only copy keeps its text when
        /// the combo has no selection.
        /// </summary>
        private void SetControlText(Control ctl, string text)
        {
            try
            {
                if (!string.IsNullOrEmpty(text)) ctl.Text = text;
            }
            catch
            {
            }
        }

        /// <summary>
        /// Fills the channel list only when Kofax is the selected type, and only once per dialog.
        /// If the Kofax runtime is not loaded, the list holds just the stored channel or the
        /// placeholder, so the source still shows its setting. The guard flag stops these
        /// programmatic selections from scheduling a reconnect.
        /// </summary>
        private void DisplayKofaxChannels()
        {
            string strsetting;
            if (m_kofaxchannelsloaded)
                return;

            if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "Kofax".ToUpper())
            {
                if (m_acquire.KfxLoaded())
                {
                    LoadKofaxChannels();
                    SelectKofaxChannel();
                }
                else
                {
                    m_oncbkofaxchannelchange = true;
                    strsetting = "";
                    strsetting = AcqSource.KofaxChannelName;
                    if (string.IsNullOrEmpty(strsetting)) strsetting = unspecified_const;
                    cbKofaxChannel.Items.Add(strsetting);
                    cbKofaxChannel.SelectedIndex = 0;
                    m_oncbkofaxchannelchange = false;
                }
                m_kofaxchannelsloaded = true;
            }
        }

        /// <summary>
        /// When the driver list cannot be loaded, m_twainprops.DeviceDriverName is read, so
        /// m_twainprops must already exist. That is why callers run this after ConnectToSource.
        /// </summary>
        private void DisplayTWAINSources()
        {
            string strsetting;
            if (m_twainsourcesloaded)
                return;

            if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "DbTWAIN".ToUpper())
            {
                if (m_acquire.twnLoad())
                {
                    LoadTWAINSources();
                    SelectTWAINSource();
                }
                else
                {
                    strsetting = "";
                    strsetting = m_twainprops.DeviceDriverName;
                    if (string.IsNullOrEmpty(strsetting)) strsetting = unspecified_const;
                    cbTWAINSource.Items.Add(strsetting);
                    cbTWAINSource.SelectedIndex = 0;
                }
                m_twainsourcesloaded = true;
            }
        }

        /// <summary>
        /// Scan channels are listed before file-import channels, and duplicates are not removed.
        /// SelectKofaxChannel, called next, replaces this first selection when it finds the stored
        /// channel or a default.
        /// </summary>
        private void LoadKofaxChannels()
        {
            if (!m_acquire.KfxAvailable())
                return;

            List<string> scanchannels = m_acquire.kfxGetChannels(false);
            List<string> fimpchannels = m_acquire.kfxGetChannels(true);
            foreach (string strchannel in scanchannels)
            {
                cbKofaxChannel.Items.Add(strchannel);
            }
            foreach (string strchannel in fimpchannels)
            {
                cbKofaxChannel.Items.Add(strchannel);
            }
            if (cbKofaxChannel.Items.Count > 0) cbKofaxChannel.SelectedIndex = 0;
        }

        /// <summary>
        /// Selection order: first the stored channel, matched ignoring case. For an existing source
        /// whose channel is missing, the stored name or the placeholder is added as an extra item
        /// so the setting is not lost. For a new source, the first scan channel is chosen, else the
        /// first file-import channel. With no channels at all, a warning is shown and only the
        /// stored name or placeholder is listed.
        /// </summary>
        private void SelectKofaxChannel()
        {
            string strfoundchannel = null;
            bool bfoundchannel = false;
            string strchanneloffline = "";
            string strset;
            if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() != "Kofax".ToUpper())
                return;

            if (cbKofaxChannel.Items.Count == 0)
            {
                MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Err_NoKofaxChannels", "No Kofax channels could be found."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                strset = AcqSource.KofaxChannelName;
                if (string.IsNullOrEmpty(strset)) strset = unspecified_const;
                m_oncbkofaxchannelchange = true;
                cbKofaxChannel.Items.Add(strset);
                try
                {
                    cbKofaxChannel.Text = strset;
                }
                catch
                { 
                }
                m_oncbkofaxchannelchange = false;
                return;
            }

            for (int index = 0; index < cbKofaxChannel.Items.Count; index++)
            {
                if (m_acqsource.KofaxChannelName.ToUpper() == cbKofaxChannel.Items[index].ToString().ToUpper())
                {
                    bfoundchannel = true;
                    strfoundchannel = cbKofaxChannel.Items[index].ToString();
                    break;
                }
            }

            if (bfoundchannel)
            {
                m_oncbkofaxchannelchange = true;
                try
                {
                    cbKofaxChannel.Text = m_acqsource.KofaxChannelName;
                }
                catch
                {
                }
                m_oncbkofaxchannelchange = false;
            }
            else
            {
                if (!m_createnew)
                {
                    strchanneloffline = "";
                    if (!string.IsNullOrEmpty(m_acqsource.KofaxChannelName))
                        strchanneloffline = m_acqsource.KofaxChannelName;
                    else
                        strchanneloffline = unspecified_const;

                    m_oncbkofaxchannelchange = true;
                    cbKofaxChannel.Items.Add(strchanneloffline);
                    try
                    {
                        cbKofaxChannel.Text = strchanneloffline;
                    }
                    catch
                    {
                    }
                    m_oncbkofaxchannelchange = false;
                }
                else
                {
                    strfoundchannel = m_acquire.kfxGetFirstScanChannel();
                    if (string.IsNullOrEmpty(strfoundchannel))
                        strfoundchannel = m_acquire.kfxGetFirstFileImportChannel();
                    if (!string.IsNullOrEmpty(strfoundchannel))
                    {
                        m_oncbkofaxchannelchange = true;
                        try
                        {
                            cbKofaxChannel.Text = strfoundchannel;
                        }
                        catch
                        {
                        }
                        m_oncbkofaxchannelchange = false;
                    }
                }
            }
        }

        /// <summary>
        /// Ignores case; name must not be null.
        /// </summary>
        private bool isKofaxChannelAvailable(string name)
        {
            for (int index = 0; index < cbKofaxChannel.Items.Count; index++)
                if (cbKofaxChannel.Items[index].ToString().ToUpper() == name.ToUpper())
                    return true;
            return false;
        }

        /// <summary>
        /// Ignores case here, unlike the driver match in SelectTWAINSource; name must not be null.
        /// </summary>
        private bool isTWAINSourceAvailable(string name)
        {
            for (int index = 0; index < cbTWAINSource.Items.Count; index++)
                if (cbTWAINSource.Items[index].ToString().ToUpper() == name.ToUpper())
                    return true;
            return false;
        }

        /// <summary>
        /// Leaves the list empty when TWAIN cannot load or reports no sources; SelectTWAINSource
        /// then reports the empty list.
        /// </summary>
        private void LoadTWAINSources()
        {
            System.Collections.ArrayList strlist = new System.Collections.ArrayList();
            bool bretval = false;

            if (!m_acquire.twnLoad())
                return;

            bretval = m_acquire.twnGetSources(strlist);
            if (!bretval)
                return;

            if (strlist.Count == 0)
                return;

            foreach (string strsource in strlist)
                cbTWAINSource.Items.Add(strsource);
        }

        /// <summary>
        /// Unlike the Kofax channel, the driver name is matched case-sensitively. An existing
        /// source whose driver is not listed gets a warning, and the stored name or the placeholder
        /// is added as an extra item. A new source falls back to the default TWAIN source. With an
        /// empty list and an existing source, control falls through to the not-found branch below.
        /// </summary>
        private void SelectTWAINSource()
        {
            bool bfound = false;
            string strdefaultsource = "";
            string strcurrent;

            if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() != "DbTWAIN".ToUpper())
                return;

            if (cbTWAINSource.Items.Count == 0)
            {
                MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Err_NoTWAINDrivers", "No TWAIN drivers could be found on system."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                if (m_createnew)
                {
                    strcurrent = m_twainprops.DeviceDriverName;
                    if (string.IsNullOrEmpty(strcurrent)) strcurrent = unspecified_const;
                    cbTWAINSource.Items.Add(strcurrent);
                    try
                    {
                        cbTWAINSource.Text = strcurrent;
                    }
                    catch
                    {
                    }
                    return;
                }
            }

            for (int index = 0; index < cbTWAINSource.Items.Count; index++)
            {
                string strtwainsource = cbTWAINSource.Items[index].ToString();
                if (strtwainsource == m_twainprops.DeviceDriverName)
                {
                    bfound = true;
                    break;
                }
            }

            if (bfound)
            {
                try
                {
                    cbTWAINSource.Text = m_twainprops.DeviceDriverName;
                }
                catch
                {
                }
            }
            else
            {
                if (!m_createnew)
                {
                    strcurrent = "";
                    if (!string.IsNullOrEmpty(m_twainprops.DeviceDriverName))
                    {
                        MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Err_TWAINSourceNotFound", "TWAIN source not available on system."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        strcurrent = m_twainprops.DeviceDriverName;
                    }
                    else
                    {
                        MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Err_TWAINSourceUnspecified", "TWAIN source is unspecified."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        strcurrent = unspecified_const;
                    }
                    if (!string.IsNullOrEmpty(strcurrent))
                    {
                        cbTWAINSource.Items.Add(strcurrent);
                        try
                        {
                            cbTWAINSource.Text = strcurrent;
                        }
                        catch
                        {
                        }
                    }
                }
                else
                {
                    m_acquire.twnGetDefaultSource(ref strdefaultsource);
                    if (!string.IsNullOrEmpty(strdefaultsource))
                    {
                        try
                        {
                            cbTWAINSource.Text = strdefaultsource;
                        }
                        catch
                        {
                        }
                    }
                }
            }
        }

        /// <summary>
        /// File Import is always listed first. Kofax and TWAIN appear only when available.
        /// SelectAcquireType replaces the index 0 selection.
        /// </summary>
        private void LoadAcquireTypes()
        {
            cbAcquireType.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_AcquireType_FileImport", "File Import"));
            if (m_acquire.KfxAvailable())
                cbAcquireType.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_AcquireType_Kofax", "Kofax"));
            if (m_acquire.twnAvailable())
                cbAcquireType.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_AcquireType_TWAIN", "TWAIN"));

            // File Import is always added above, so only Kofax or TWAIN can be missing here. A
            // missing stored type is appended anyway, so an existing source still shows its own
            // type.
            if (!IsAcquisitionAvailable(m_acqsource.AcquistionType))
            {
                if (m_acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQUIRE_KOFAX)
                    cbAcquireType.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_AcquireType_Kofax", "Kofax"));

                if (m_acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQUIRE_TWAIN)
                    cbAcquireType.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_AcquireType_TWAIN", "TWAIN"));

                if (m_acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQUIRE_FILEIMPORT)
                    cbAcquireType.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_AcquireType_FileImport", "File Import"));
            }
            cbAcquireType.SelectedIndex = 0;
        }

        /// <summary>
        /// Matching goes through AquireSourceNameFromSourceDisplayName, so an item that is neither
        /// the TWAIN nor the File Import display name counts as Kofax.
        /// </summary>
        private bool IsAcquisitionAvailable(DbAcqCommon.Types.AcquisitionType acqtype)
        {
            for (int index = 0; index < cbAcquireType.Items.Count; index++)
            {
                if (acqtype == DbAcqCommon.Types.AcquisitionType.ACQUIRE_KOFAX)
                {
                    if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Items[index].ToString()).ToUpper() == "Kofax".ToUpper())
                        return true;
                }

                if (acqtype == DbAcqCommon.Types.AcquisitionType.ACQUIRE_TWAIN)
                {
                    if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Items[index].ToString()).ToUpper() == "DbTWAIN".ToUpper())
                        return true;
                }

                if (acqtype == DbAcqCommon.Types.AcquisitionType.ACQUIRE_FILEIMPORT)
                {
                    if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Items[index].ToString()).ToUpper() == "DbFileImport".ToUpper())
                        return true;
                }
            }
            return false;
        }

        /// <summary>
        /// acqtype is compared ignoring case against the source names "KOFAX", "DBTWAIN" and
        /// "DBFILEIMPORT".
        /// </summary>
        private bool IsAcquisitionAvailable(string acqtype)
        {
            for (int index = 0; index < cbAcquireType.Items.Count; index++)
            {
                if (acqtype.ToUpper() == AquireSourceNameFromSourceDisplayName(cbAcquireType.Items[index].ToString()).ToUpper())
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Any type other than Kofax or TWAIN selects File Import. A failed selection is logged,
        /// and the combo keeps index 0.
        /// </summary>
        private void SelectAcquireType()
        {
            // Set the source type to the current
            string strsourcename = "";

            if (m_acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQUIRE_KOFAX)
            {
                strsourcename = "Kofax";
            }
            else
            {
                if (m_acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQUIRE_TWAIN)
                {
                    strsourcename = "DbTWAIN";
                }
                else
                {
                    strsourcename = "DbFileImport";
                }
            }

            try
            {
                cbAcquireType.Text = AquireSourceDisplayNameFromSourceName(strsourcename);
            }
            catch (Exception e)
            {
                DbAcqCommon.Globals.LogErrorMessage(e.ToString());
            }
        }

        private void SelectControl(Control ctl)
        {
            try
            {
                this.ActiveControl = ctl;
            }
            catch
            {
            }
        }

        private void cmdOK_Click(object sender, System.EventArgs e)
        {
            string strname = txtName.Text;

            // Only spaces are trimmed; tabs stay. The trimmed text is written back so
            // RecordScanSource stores the same name that was checked.
            strname = strname.Trim(' ');

            txtName.Text = strname;

            // Validate that there is a name and that there is a unique acquisition source name out there
            if (string.IsNullOrEmpty(strname))
            {
                errorProvider1.SetError(txtName, ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Err_InvalidSource", "You must enter a valid source name."));
                SelectControl(txtName);
                return;
            }

            // Do not allow saving over the top of another source of the same name.
            if (m_createnew)
            {
                if (m_acquire.FindAcquisitionSource(strname) != null)
                {
                    errorProvider1.SetError(txtName, ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Err_SourceExists", "Source already exists with this name."));
                    SelectControl(txtName);
                    return;
                }
            }
            else
            {
                // An edited source may keep its own name without a lookup. The check ignores case,
                // so changing only the letter case passes; any other name must not already exist.
                if (strname.ToUpper() != m_acqsourceorig.Name.ToUpper())
                    if (m_acquire.FindAcquisitionSource(strname) != null)
                    {
                        errorProvider1.SetError(txtName, ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Err_SourceExists", "Source already exists with this name."));
                        SelectControl(txtName);
                        return;
                    }
            }

            // Controls are copied into m_acqsource and the TWAIN driver name before the defaults
            // are written and before SaveProperties, because both read these values.
            RecordScanSource(m_acqsource);
            RecordTWAINDriverName(m_acqsource);

            SaveConnectionDetails();

            // In acquire mode nothing is saved here; edits stay in memory unless Save Settings is
            // used.
            if (SaveChangesRequired())
            {
                if (!m_acquire.SaveProperties(m_acqsource, m_twainprops, m_fimpprops, m_bibarcodeprops, m_abfrbarcodeprops))
                    MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Err_FailedToSaveSource", "Failed to save source properties, check sources folder availability/permissions."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            
            // The dialog hides rather than closes, so the caller can still read AcqSource and the
            // props objects afterwards.
            m_okclicked = true;
            this.DialogResult = DialogResult.Cancel;
        }

        private bool m_okclicked = false;

        private OperationTypes m_operationmode = OperationTypes.OP_PROPERTIES;
        /// <summary>
        /// LoadSettingsRequired and SaveChangesRequired are both false only in OP_ACQUIRE. The
        /// settings dialogs then neither reload from nor save to the source folder, and edits wait
        /// for Save Settings.
        /// </summary>
        private bool LoadSettingsRequired()
        {
            bool bretval = true;
            if (m_operationmode == OperationTypes.OP_ACQUIRE)
            {
                bretval = false;
            }
            return bretval;
        }

        private bool SaveChangesRequired()
        {
            bool bretval = true;
            if (m_operationmode == OperationTypes.OP_ACQUIRE)
            {
                bretval = false;
            }
            return bretval;
        }

		/// <summary>
		/// Barcode settings are loaded first for every type, because barcode status is shown for
		/// all of them. Kofax settings are loaded only when connecting returns a positive count.
		/// TWAIN and file import set m_acqsource.FileImport here; this method does not set it for
		/// Kofax.
		/// </summary>
		private void ConnectToSource()
		{
            LoadSepModuleBarcodeProps();
            if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "Kofax".ToUpper())
            {
                if (m_acquire.KfxAvailable())
                {
                    if (m_acquire.kfxConnectToChannel(AcqSource) > 0)
                        LoadKofaxProps();
                }
            }
            else
                if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "DbTWAIN".ToUpper())
                {
                    LoadTwainProps();
                    m_acqsource.FileImport = false;
                }
                else
                {
                    LoadFimpProps();
                    m_acqsource.FileImport = true;
                }
		}

        /// <summary>
        /// Only in OP_PROPERTIES; in acquire mode the settings already on m_acqsource are used.
        /// </summary>
        private void LoadKofaxProps()
        {
            if (m_operationmode == OperationTypes.OP_PROPERTIES)
                m_acquire.kfxLoadSettings(m_acqsource);
        }

        /// <summary>
        /// AbFr barcode settings are loaded when AbFr is enabled, otherwise the BI settings. Only
        /// one of the two is loaded.
        /// </summary>
        private void LoadSepModuleBarcodeProps()
        {
            if (m_acquire.AbFrEnabled()) LoadAbFrBarcodeProps();
            else LoadBiBarcodeProps();
        }

        private void LoadAbFrBarcodeProps()
        {
            string strmessage = "";
            string strfilename = m_acqsource.Folder + "AbFrBarcodes.xml";

            // In OP_PROPERTIES the file is always reloaded. In OP_ACQUIRE it is loaded only when
            // the caller supplied no props object, so settings handed in through the public
            // property are kept. The path is Folder with the file name appended directly, so
            // Folder must end with a path separator. The same rules apply to the other Load
            // methods below.
            if ((m_operationmode == OperationTypes.OP_PROPERTIES) || (m_abfrbarcodeprops == null))
            {
                if (m_abfrbarcodeprops == null)
                    m_abfrbarcodeprops = new DbAcqCommon.AbFrBarcodeProps();
                m_abfrbarcodeprops.LoadXML(strfilename, ref strmessage);
            }
        }

        private void LoadBiBarcodeProps()
        {
            string strmessage = "";
            string strfilename = m_acqsource.Folder + "BIBarcodes.xml";

            if ((m_operationmode == OperationTypes.OP_PROPERTIES) || (m_bibarcodeprops == null))
            {
                if (m_bibarcodeprops == null)
                    m_bibarcodeprops = new DbAcqCommon.BIBarcodeProps();
                m_bibarcodeprops.LoadXML(strfilename, ref strmessage);
            }
        }

        private void LoadFimpProps()
        {
            string strmessage = "";
            string strfilename = m_acqsource.Folder + "DbFileImport.xml";

            if ((m_operationmode == OperationTypes.OP_PROPERTIES) || (m_fimpprops == null))
            {
                if (m_fimpprops == null)
                    m_fimpprops = new DbAcqCommon.FileImportProps();
                m_fimpprops.LoadXML(strfilename, ref strmessage);
            }
        }

        private void LoadTwainProps()
        {
            string recordeddefaultsourcedriver;
            string strmessage = "";
            string strfilename = m_acqsource.Folder + "DbTWAIN.xml";

            if ((m_operationmode == OperationTypes.OP_PROPERTIES) || (m_twainprops == null))
            {
                // The registry default is applied only to a newly created props object for a new
                // source, and before LoadXML runs.
                if (m_twainprops == null)
                {
                    m_twainprops = new DbAcqCommon.TWAINProps();
                    if (m_createnew)
                    {
                        recordeddefaultsourcedriver = DbAcqCommon.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\Contoso\\DbAcquire\\Settings", "TWAINSource", "");
                        if (!string.IsNullOrEmpty(recordeddefaultsourcedriver))
                            m_twainprops.DeviceDriverName = recordeddefaultsourcedriver;
                    }
                }
                m_twainprops.LoadXML(strfilename, ref strmessage);
            }
        }

        /// <summary>
        /// Only for TWAIN. An empty selection or the placeholder leaves the previous driver name in
        /// m_twainprops.
        /// </summary>
        private void RecordTWAINDriverName(DbAcqCommon.AcqSource acqsource)
        {
            if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "DbTWAIN".ToUpper())
            {
                if (!string.IsNullOrEmpty(cbTWAINSource.Text) && (cbTWAINSource.Text.ToUpper() != unspecified_const.ToUpper()))
                    m_twainprops.DeviceDriverName = cbTWAINSource.Text;
            }
        }

		/// <summary>
		/// Copies the controls into acqsource. The channel is cleared first so that only a Kofax
		/// source carries one. The type comes from the combo text, so empty combo text records
		/// Kofax.
		/// </summary>
		private void RecordScanSource(DbAcqCommon.AcqSource acqsource)
		{
            acqsource.Name = txtName.Text;
            acqsource.FileImportSource = txtFileImport.Text;
            acqsource.PostImportSource = txtPostImport.Text;
            acqsource.KofaxChannelName = "";
            if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "Kofax".ToUpper())
            {
                acqsource.AcquistionType = DbAcqCommon.Types.AcquisitionType.ACQUIRE_KOFAX;
                acqsource.KofaxChannelName = cbKofaxChannel.Text;
            }
            else
                if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "DbTWAIN".ToUpper())
                    acqsource.AcquistionType = DbAcqCommon.Types.AcquisitionType.ACQUIRE_TWAIN;
                else
                    acqsource.AcquistionType = DbAcqCommon.Types.AcquisitionType.ACQUIRE_FILEIMPORT;
		}
		/// <summary>
		/// Hides without copying the controls into m_acqsource, so OKClicked stays false. Changes
		/// already made through the device buttons are not rolled back here.
		/// </summary>
		private void cmdCancel_Click(object sender, System.EventArgs e)
		{
			this.DialogResult = DialogResult.Cancel;
		}

		/// <summary>
		/// Pattern shared by every device button. The guard drops a click while another dialog is
		/// running. PreModalActionControls disables all controls during the modal dialog. The dirty
		/// flag is set whether or not anything changed, and that enables Save Settings.
		/// PostModalActionControls then re-queries the status labels.
		/// </summary>
		private void btnDeviceProperties_Click(object sender, System.EventArgs e)
		{
            if (m_deviceprocessing)
                return;
            m_deviceprocessing = true;
            PreModalActionControls();
            DeviceProperties();
            m_devicesettingsdirty = true;
            PostModalActionControls();
            m_deviceprocessing = false;
		}

        /// <summary>
        /// The controls are copied into m_acqsource first, so the dialog sees the current type,
        /// channel and driver. For Kofax, a connection result of zero or less stops before the
        /// settings dialog opens.
        /// </summary>
        private void DeviceProperties()
        {
            int channelstatus = 0;
            RecordScanSource(m_acqsource);
            RecordTWAINDriverName(m_acqsource);
            if (m_acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQUIRE_KOFAX)
            {
                channelstatus = m_acquire.kfxConnectToChannel(m_acqsource);
                if (channelstatus <= 0)
                    return;
                m_acquire.kfxDeviceSettings(m_acqsource, m_colorpermitted, LoadSettingsRequired(), SaveChangesRequired());
            }
            else
                if (m_acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQUIRE_TWAIN)
                    m_acquire.twnDeviceSettings(m_acqsource, m_twainprops, m_colorpermitted, SaveChangesRequired());
                else
                    m_acquire.fimpDeviceSettings(m_acqsource, m_fimpprops, m_colorpermitted, SaveChangesRequired());
        }

        /// <summary>
        /// Before the first load, everything is hidden so half-filled controls never show. After
        /// it, acquire mode replaces each combo with its read-only text box and shows Save Settings
        /// and Preview. Visibility follows m_acqsource.AcquistionType, which RecordScanSource
        /// updates from the combo.
        /// </summary>
        private void ControlsVisibility()
        {
            if (!m_loaded)
            {
                cmdOK.Visible = false;
                cmdCancel.Visible = false;
                cmdSave.Visible = false;
                cmdPreview.Visible = false;
                lblSourceName.Visible = false;
                txtName.Visible = false;
                lblAcquireType.Visible = false;
                cbAcquireType.Visible = false;
                btnDeviceProperties.Visible = false;
                lblDeviceProperties.Visible = false;
                btnBarcodes.Visible = false;
                lblBarcodes.Visible = false;
                btnStorageFormat.Visible = false;
                lblStorageFormat.Visible = false;
                btnAdvanced.Visible = false;
                lblFileImport.Visible = false;
                txtFileImport.Visible = false;
                btnBrowse.Visible = false;
                lblPostImport.Visible = false;
                txtPostImport.Visible = false;
                btnPostImportBrowse.Visible = false;
                AdvancedControlVisisible(false);
                cbKofaxChannel.Visible = false;
                lblKofaxChannel.Visible = false;
                cbTWAINSource.Visible = false;
                lblTWAINSource.Visible = false;
                txtAcquireType.Visible = false;
                txtKofaxChannel.Visible = false;
                txtTWAINSource.Visible = false;
                return;
            }

            cmdOK.Visible = true;
            cmdCancel.Visible = true;

            if (m_operationmode == OperationTypes.OP_ACQUIRE)
            {
                cmdSave.Visible = true;
                cmdPreview.Visible = true;
            }
            lblSourceName.Visible = true;
            txtName.Visible = true;
            lblAcquireType.Visible = true;
            cbAcquireType.Visible = (m_operationmode == OperationTypes.OP_PROPERTIES);
            txtAcquireType.Visible = (m_operationmode == OperationTypes.OP_ACQUIRE);
            btnDeviceProperties.Visible = true;
            lblDeviceProperties.Visible = true;
            btnBarcodes.Visible = true;
            lblBarcodes.Visible = true;
            // For Kofax, the folder fields appear only for a file-import channel in properties
            // mode, and the advanced group follows the Advanced toggle.
            if (m_acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQUIRE_KOFAX)
            {
                btnAdvanced.Visible = true;
                AdvancedControlVisisible(m_advexpanded);
                if (m_operationmode == OperationTypes.OP_PROPERTIES)
                {
                    lblFileImport.Visible = m_acqsource.FileImport;
                    txtFileImport.Visible = m_acqsource.FileImport;
                    lblPostImport.Visible = m_acqsource.FileImport;
                    txtPostImport.Visible = m_acqsource.FileImport;
                }
                
                if (m_operationmode == OperationTypes.OP_PROPERTIES)
                    btnBrowse.Visible = m_acqsource.FileImport;
                if (m_operationmode == OperationTypes.OP_PROPERTIES)
                    btnPostImportBrowse.Visible = m_acqsource.FileImport;
                cbKofaxChannel.Visible = (m_operationmode == OperationTypes.OP_PROPERTIES);
                txtKofaxChannel.Visible = (m_operationmode == OperationTypes.OP_ACQUIRE);
                lblKofaxChannel.Visible = true;
                cbTWAINSource.Visible = false;
                lblTWAINSource.Visible = false;
           }
            else
                if (m_acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQUIRE_TWAIN)
                {
                    AdvancedControlVisisible(false);
                    btnAdvanced.Visible = false;
                    lblFileImport.Visible = false;
                    txtFileImport.Visible = false;
                    btnBrowse.Visible = false;
                    lblPostImport.Visible = false;
                    txtPostImport.Visible = false;
                    btnPostImportBrowse.Visible = false;
                    cbKofaxChannel.Visible = false;
                    lblKofaxChannel.Visible = false;
                    cbTWAINSource.Visible = (m_operationmode == OperationTypes.OP_PROPERTIES);
                    txtTWAINSource.Visible = (m_operationmode == OperationTypes.OP_ACQUIRE);
                    lblTWAINSource.Visible = true;
                }
                else
                {
                    AdvancedControlVisisible(false);
                    btnAdvanced.Visible = false;
                    if (m_operationmode == OperationTypes.OP_PROPERTIES)
                    {
                        lblFileImport.Visible = true;
                        txtFileImport.Visible = true;
                        lblPostImport.Visible = true;
                        txtPostImport.Visible = true;
                    }
                    
                    if (m_operationmode == OperationTypes.OP_PROPERTIES) btnBrowse.Visible = true;
                    if (m_operationmode == OperationTypes.OP_PROPERTIES) btnPostImportBrowse.Visible = true;
                    cbKofaxChannel.Visible = false;
                    lblKofaxChannel.Visible = false;
                    cbTWAINSource.Visible = false;
                    lblTWAINSource.Visible = false;
                }
        }

        /// <summary>
        /// Save Settings is enabled only while there are unsaved device changes; cmdSave_Click
        /// clears that flag.
        /// </summary>
        private void ActionButtonsEnabled(bool enabled)
        {
            cmdSave.Enabled = enabled && m_devicesettingsdirty;
            cmdOK.Enabled = enabled;
            cmdCancel.Enabled = enabled;
            cmdPreview.Enabled = enabled;
        }

        /// <summary>
        /// The read-only text boxes follow the enabled state of their combos.
        /// </summary>
        private void GeneralControlsEnabled(bool enabled)
        {
            txtName.Enabled = enabled;
            btnBrowse.Enabled = enabled;
            txtFileImport.Enabled = enabled;
            btnAdvanced.Enabled = enabled;
            cbAcquireType.Enabled = enabled;
            cbKofaxChannel.Enabled = enabled;
            cbTWAINSource.Enabled = enabled;
            txtAcquireType.Enabled = cbAcquireType.Enabled;
            txtKofaxChannel.Enabled = cbKofaxChannel.Enabled;
            txtTWAINSource.Enabled = cbTWAINSource.Enabled;
        }

        /// <summary>
        /// Acquire mode changes the title, locks the name and import folder, and relabels OK as
        /// Scan. Properties mode keeps the designer texts.
        /// </summary>
        private void OperationModeControlsStatus()
        {
            if (m_operationmode == OperationTypes.OP_ACQUIRE)
            {
                this.Text = "Acquire Images";
                txtName.ReadOnly = true;
                txtFileImport.ReadOnly = true;
                cmdOK.Text = "Scan";
            }
        }

        /// <summary>
        /// Stacks controls down from left 27, top 21 and recomputes the form height. With the
        /// designer sizes, the type combo sits at left 27 + 436 − 162 = 301 and top 21 + 30 = 51.
        /// Example for a Kofax scanning source with Advanced collapsed: channel top 51 + 21 + 30 =
        /// 102, device row 102 + 21 + 30 = 153, Barcodes row 153 + 23 + 8 = 184, OK 184 + 23 + 40 =
        /// 247, form Height 247 + 23 + 50 = 320.
        /// </summary>
        private void ControlsLayout()
        {
            int leftstandard;
            int topanchor;
            int bottomanchor;
            int bottomnext;
            if (!m_loaded)
                return;
            leftstandard = 27;
            topanchor = 21;

            txtName.Left = leftstandard;
            txtName.Top = topanchor;

            lblSourceName.Left = txtName.Left - 4;
            lblSourceName.Top = txtName.Top - lblSourceName.Height - 4;

            cbAcquireType.Left = txtName.Left + txtName.Width - cbAcquireType.Width;
            cbAcquireType.Top = txtName.Top + 30;

            txtAcquireType.Left = cbAcquireType.Left;
            txtAcquireType.Top = cbAcquireType.Top;
            txtAcquireType.Width = cbAcquireType.Width;
            txtAcquireType.Height = cbAcquireType.Height;

            lblAcquireType.Left = cbAcquireType.Left - lblAcquireType.Width - 30;
            lblAcquireType.Top = cbAcquireType.Top + cbAcquireType.Height / 2 - lblAcquireType.Height / 2;

            btnAdvanced.Top = cbAcquireType.Top + cbAcquireType.Height / 2 - btnAdvanced.Height / 2;
            btnAdvanced.Left = txtName.Left;

            txtFileImport.Left = txtName.Left;
            txtFileImport.Top = cbAcquireType.Top + cbAcquireType.Height + 35;

            lblFileImport.Left = txtFileImport.Left - 4;
            lblFileImport.Top = txtFileImport.Top - lblFileImport.Height - 4;


            btnBrowse.Top = txtFileImport.Top + txtFileImport.Height / 2 - btnBrowse.Height / 2;
            btnBrowse.Left = txtFileImport.Left + txtFileImport.Width + 4;

            bottomnext = txtFileImport.Top + txtFileImport.Height;
            if (txtPostImport.Visible)
            {
                txtPostImport.Width = txtFileImport.Width;
                txtPostImport.Left = txtName.Left;
                txtPostImport.Top = txtFileImport.Top + txtFileImport.Height + 25;

                lblPostImport.Left = txtPostImport.Left - 4;
                lblPostImport.Top = txtPostImport.Top - lblPostImport.Height - 4;


                btnPostImportBrowse.Top = txtPostImport.Top + txtPostImport.Height / 2 - btnPostImportBrowse.Height / 2;
                btnPostImportBrowse.Left = txtPostImport.Left + txtPostImport.Width + 4;

                bottomnext = txtPostImport.Top + txtPostImport.Height;
            }


            // The channel row sits directly under the type combo unless folder fields are shown
            // above it, which happens for a file-import source in properties mode.
            if ((!m_acqsource.FileImport) || (m_operationmode == OperationTypes.OP_ACQUIRE))
                cbKofaxChannel.Top = cbAcquireType.Top + cbAcquireType.Height + 30;
            else
                cbKofaxChannel.Top = bottomnext + 30;

            cbKofaxChannel.Left = txtName.Left;

            txtKofaxChannel.Left = cbKofaxChannel.Left;
            txtKofaxChannel.Top = cbKofaxChannel.Top;
            txtKofaxChannel.Width = cbKofaxChannel.Width;
            txtKofaxChannel.Height = cbKofaxChannel.Height;

            lblKofaxChannel.Left = cbKofaxChannel.Left - 4;
            lblKofaxChannel.Top = cbKofaxChannel.Top - lblKofaxChannel.Height - 4;

            cbTWAINSource.Left = cbKofaxChannel.Left;
            cbTWAINSource.Top = cbKofaxChannel.Top;

            txtTWAINSource.Left = cbTWAINSource.Left;
            txtTWAINSource.Top = cbTWAINSource.Top;
            txtTWAINSource.Width = cbTWAINSource.Width;
            txtTWAINSource.Height = cbTWAINSource.Height;

            lblTWAINSource.Left = cbTWAINSource.Left - 4;
            lblTWAINSource.Top = cbTWAINSource.Top - lblTWAINSource.Height - 4;

            bottomanchor = 0;

            if (m_acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQUIRE_KOFAX)
            {
                bottomanchor = cbKofaxChannel.Top + cbKofaxChannel.Height + 30;
            }
            else
                if (m_acqsource.AcquistionType == DbAcqCommon.Types.AcquisitionType.ACQUIRE_TWAIN)
                {
                    bottomanchor = cbTWAINSource.Top + cbTWAINSource.Height + 30;
                }
                else
                {
                    // File import in acquire mode hides the folder fields, so the buttons move up
                    // under the type combo.
                    if (m_operationmode == OperationTypes.OP_ACQUIRE)
                        bottomanchor = cbAcquireType.Top + cbAcquireType.Height + 30;
                    else
                        bottomanchor = bottomnext + 30;
                }

            btnDeviceProperties.Top = bottomanchor;
            lblDeviceProperties.Top = btnDeviceProperties.Top + btnDeviceProperties.Height / 2 - lblDeviceProperties.Height / 2;
            btnDeviceProperties.Left = txtName.Left;
            lblDeviceProperties.Left = btnDeviceProperties.Left + btnDeviceProperties.Width + 4;
            btnBarcodes.Top = btnDeviceProperties.Top + btnDeviceProperties.Height + 8;
            lblBarcodes.Top = btnBarcodes.Top + btnBarcodes.Height / 2 - lblBarcodes.Height / 2;
            btnBarcodes.Left = txtName.Left;
            lblBarcodes.Left = btnBarcodes.Left + btnBarcodes.Width + 4;

            btnStorageFormat.Top = btnBarcodes.Top + btnBarcodes.Height + 8;
            lblStorageFormat.Top = btnStorageFormat.Top + btnStorageFormat.Height / 2 - lblStorageFormat.Height / 2;
            btnStorageFormat.Left = txtName.Left;
            lblStorageFormat.Left = btnStorageFormat.Left + btnStorageFormat.Width + 4;

            btnDeskew.Top = btnStorageFormat.Top + btnStorageFormat.Height + 8;
            lblDeskew.Top = btnDeskew.Top + btnDeskew.Height / 2 - lblDeskew.Height / 2;
            btnDeskew.Left = txtName.Left;
            lblDeskew.Left = btnDeskew.Left + btnDeskew.Width + 4;

            btnBBRemoval.Top = btnDeskew.Top + btnDeskew.Height + 8;
            lblBBRemoval.Top = btnBBRemoval.Top + btnBBRemoval.Height / 2 - lblBBRemoval.Height / 2;
            btnBBRemoval.Left = txtName.Left;
            lblBBRemoval.Left = btnBBRemoval.Left + btnBBRemoval.Width + 4;

            btnDeshade.Top = btnBBRemoval.Top + btnBBRemoval.Height + 8;
            lblDeshade.Top = btnDeshade.Top + btnDeshade.Height / 2 - lblDeshade.Height / 2;
            btnDeshade.Left = txtName.Left;
            lblDeshade.Left = btnDeshade.Left + btnDeshade.Width + 4;

            btnDespeckle.Top = btnDeshade.Top + btnDeshade.Height + 8;
            lblDespeckle.Top = btnDespeckle.Top + btnDespeckle.Height / 2 - lblDespeckle.Height / 2;
            btnDespeckle.Left = txtName.Left;
            lblDespeckle.Left = btnDespeckle.Left + btnDespeckle.Width + 4;

            btnEdgeEnhance.Top = btnDespeckle.Top + btnDespeckle.Height + 8;
            lblEdgeEnhance.Top = btnEdgeEnhance.Top + btnEdgeEnhance.Height / 2 - lblEdgeEnhance.Height / 2;
            btnEdgeEnhance.Left = txtName.Left;
            lblEdgeEnhance.Left = btnEdgeEnhance.Left + btnEdgeEnhance.Width + 4;

            btnLineRemoval.Top = btnEdgeEnhance.Top + btnEdgeEnhance.Height + 8;
            lblLineRemoval.Top = btnLineRemoval.Top + btnLineRemoval.Height / 2 - lblLineRemoval.Height / 2;
            btnLineRemoval.Left = txtName.Left;
            lblLineRemoval.Left = btnLineRemoval.Left + btnLineRemoval.Width + 4;

            btnStreakRemoval.Top = btnLineRemoval.Top + btnLineRemoval.Height + 8;
            lblStreakRemoval.Top = btnStreakRemoval.Top + btnStreakRemoval.Height / 2 - lblStreakRemoval.Height / 2;
            btnStreakRemoval.Left = txtName.Left;
            lblStreakRemoval.Left = btnStreakRemoval.Left + btnStreakRemoval.Width + 4;

            // OK goes under the last advanced row when the group is shown, otherwise under
            // Barcodes. Storage Format is part of the advanced group.
            if (btnStreakRemoval.Visible)
                cmdOK.Top = btnStreakRemoval.Top + btnStreakRemoval.Height + 40;
            else
                cmdOK.Top = btnBarcodes.Top + btnBarcodes.Height + 40;

            this.Height = cmdOK.Top + cmdOK.Height + 50;

            // Buttons are right-aligned in the client area. With a client width of 517, Cancel
            // sits at 517 − 75 − 27 = 415 and OK at 415 − 75 − 10 = 330.
            cmdCancel.Left = this.ClientRectangle.Width - cmdCancel.Width - leftstandard;
            cmdOK.Left = cmdCancel.Left - cmdOK.Width - 10;
            if (m_operationmode == OperationTypes.OP_ACQUIRE)
            {
                cmdSave.Left = this.ClientRectangle.Left + leftstandard;
                cmdPreview.Left = cmdSave.Left + cmdSave.Width + 10;
            }
            cmdCancel.Top = cmdOK.Top;
            cmdSave.Top = cmdOK.Top;
            cmdPreview.Top = cmdOK.Top;
        }

        /// <summary>
        /// Storage Format belongs to the advanced group and is hidden with it.
        /// </summary>
        private void AdvancedControlVisisible(bool bvisible)
        {
            btnDeshade.Visible = bvisible;
            btnDeskew.Visible = bvisible;
            btnDespeckle.Visible = bvisible;
            btnBBRemoval.Visible = bvisible;
            btnEdgeEnhance.Visible = bvisible;
            btnLineRemoval.Visible = bvisible;
            btnStreakRemoval.Visible = bvisible;

            lblDeshade.Visible = bvisible;
            lblDeskew.Visible = bvisible;
            lblDespeckle.Visible = bvisible;
            lblBBRemoval.Visible = bvisible;
            lblEdgeEnhance.Visible = bvisible;
            lblLineRemoval.Visible = bvisible;
            lblStreakRemoval.Visible = bvisible;
            
            btnStorageFormat.Visible = bvisible;
            lblStorageFormat.Visible = bvisible;
        }

		private void btnStorageFormat_Click(object sender, System.EventArgs e)
		{
            if (m_deviceprocessing)
                return;
            m_deviceprocessing = true;
            PreModalActionControls();
            StorageFormat();
            m_devicesettingsdirty = true;
            PostModalActionControls();
            m_deviceprocessing = false;
		}

        private void StorageFormat()
        {
            RecordScanSource(m_acqsource);
            RecordTWAINDriverName(m_acqsource);
            m_acquire.StorageFormat(m_acqsource, m_colorpermitted, LoadSettingsRequired(), SaveChangesRequired());
        }

        private void btnBarcodes_Click(object sender, System.EventArgs e)
        {
            if (m_deviceprocessing)
                return;
            m_deviceprocessing = true;
            PreModalActionControls();
            Barcodes();
            m_devicesettingsdirty = true;
            PostModalActionControls();
            m_deviceprocessing = false;
        }

        private void Barcodes()
        {
            if (!m_acquire.Barcodes(m_acqsource,ref m_bibarcodeprops, ref m_abfrbarcodeprops, LoadSettingsRequired(), SaveChangesRequired()))
            {
            }
        }

        /// <summary>
        /// A change counts as a user edit only outside the loading pass and outside the two
        /// deferred combo handlers. The shown code never clears the flag once set, so ApplyNewName
        /// stops replacing the name for the rest of the dialog.
        /// </summary>
        private void txtName_TextChanged(object sender, System.EventArgs e)
		{
            if (m_formshowing)
                return;
            if (m_cbacquiretypeindexchangedon)
                return;
            if (m_cbkofaxindexchangeddon)
                return;
            m_sourcenameisdirty = true;
		}

		private void btnDeskew_Click(object sender, System.EventArgs e)
		{
            if (m_deviceprocessing)
                return;
            m_deviceprocessing = true;
            PreModalActionControls();
            Deskew();
            m_devicesettingsdirty = true;
            PostModalActionControls();
            m_deviceprocessing = false;
		}

        private void Deskew()
        {
            RecordScanSource(m_acqsource);
            RecordTWAINDriverName(m_acqsource);
            m_acquire.Deskew(m_acqsource, LoadSettingsRequired(), SaveChangesRequired());
        }

		private void btnBBRemoval_Click(object sender, System.EventArgs e)
		{
            if (m_deviceprocessing)
                return;
            m_deviceprocessing = true;
            PreModalActionControls();
            BlackBorderRemoval();
            m_devicesettingsdirty = true;
            PostModalActionControls();
            m_deviceprocessing = false;
		}

        private void BlackBorderRemoval()
        {
            RecordScanSource(m_acqsource);
            RecordTWAINDriverName(m_acqsource);
            m_acquire.BlackBorderRemoval(m_acqsource, LoadSettingsRequired(), SaveChangesRequired());
        }

        private void btnDeshade_Click(object sender, System.EventArgs e)
		{
            if (m_deviceprocessing)
                return;
            m_deviceprocessing = true;
            PreModalActionControls();
            Deshade();
            m_devicesettingsdirty = true;
            PostModalActionControls();
            m_deviceprocessing = false;
		}

        private void Deshade()
        {
            RecordScanSource(m_acqsource);
            RecordTWAINDriverName(m_acqsource);
            m_acquire.Deshade(m_acqsource,LoadSettingsRequired(),SaveChangesRequired());
        }

        private void btnDespeckle_Click(object sender, System.EventArgs e)
        {
            if (m_deviceprocessing)
                return;
            m_deviceprocessing = true;
            PreModalActionControls();
            Despeckle();
            m_devicesettingsdirty = true;
            PostModalActionControls();
            m_deviceprocessing = false;
        }

        private void Despeckle()
        {
            RecordScanSource(m_acqsource);
            RecordTWAINDriverName(m_acqsource);
            m_acquire.Despeckle(m_acqsource, LoadSettingsRequired(), SaveChangesRequired());
        }

        private void btnEdgeEnhance_Click(object sender, System.EventArgs e)
		{
            if (m_deviceprocessing)
                return;
            m_deviceprocessing = true;
            PreModalActionControls();
            EdgeEnhancement();
            m_devicesettingsdirty = true;
            PostModalActionControls();
            m_deviceprocessing = false;
		}

        private void EdgeEnhancement()
        {
            RecordScanSource(m_acqsource);
            RecordTWAINDriverName(m_acqsource);
            m_acquire.EdgeEnhancement(m_acqsource,LoadSettingsRequired(),SaveChangesRequired());
        }

        private void btnLineRemoval_Click(object sender, System.EventArgs e)
		{
            if (m_deviceprocessing)
                return;
            m_deviceprocessing = true;
            PreModalActionControls();
            LineRemoval();
            m_devicesettingsdirty = true;
            PostModalActionControls();
            m_deviceprocessing = false;
		}

        private void LineRemoval()
        {
            RecordScanSource(m_acqsource);
            RecordTWAINDriverName(m_acqsource);
            m_acquire.LineRemoval(m_acqsource,LoadSettingsRequired(),SaveChangesRequired());
        }

        private void btnStreakRemoval_Click(object sender, System.EventArgs e)
		{
            if (m_deviceprocessing)
                return;
            m_deviceprocessing = true;
            PreModalActionControls();
            StreakRemoval();
            m_devicesettingsdirty = true;
            PostModalActionControls();
            m_deviceprocessing = false;
		}

        private void StreakRemoval()
        {
            RecordScanSource(m_acqsource);
            RecordTWAINDriverName(m_acqsource);
            m_acquire.StreakRemoval(m_acqsource,LoadSettingsRequired(),SaveChangesRequired());
        }

        /// <summary>
        /// Ignores changes made while loading or by code. A user change arms timer1, so the
        /// reconnect runs on the next tick, outside this event.
        /// </summary>
        private void cbKofaxChannel_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (m_formshowing)
                return;
            if (m_oncbkofaxchannelchange)
                return;
            m_timermode = TimerMode.TIMER_ONKOFAXCHANNELSELECTEDINDEXCHANGED;
            timer1.Enabled = true;
        }

        /// <summary>
        /// Skipped while the acquire-type handler runs, since that handler reconnects itself. The
        /// new channel is copied into the source before connecting, and the default name may change
        /// because a file-import channel uses a different default.
        /// </summary>
        private void OnKofaxChannelSelectedIndexChanged()
        {
            if (m_cbacquiretypeindexchangedon)
                return;
            m_cbkofaxindexchangeddon = true;
            RecordScanSource(m_acqsource);
            DeviceControlsStatus(false);
            ConnectToSource();
            DeviceControlsStatus(true);
            ApplyNewName();
            m_cbkofaxindexchangeddon = false;
        }

        private void WaitCursorEnabled(bool enabled)
        {
            if (enabled)
                this.Cursor = Cursors.WaitCursor;
            else
                this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// Only the loading pass is filtered here, so any later change of the type selection
        /// schedules a reload.
        /// </summary>
        private void cbAcquireType_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (m_formshowing)
                return;

            m_timermode = TimerMode.TIMER_ONACQUIRETYPESELECTEDINDEXCHANGED;
            timer1.Enabled = true;
        }

        /// <summary>
        /// Kofax channels are listed before RecordScanSource so there is a channel to record. TWAIN
        /// sources are listed after ConnectToSource, which creates m_twainprops. The flag keeps the
        /// generated name from counting as a user edit.
        /// </summary>
        private void OnAcquireTypeSelectedIndexChanged()
        {
            m_cbacquiretypeindexchangedon = true;

            DisplayKofaxChannels();

            RecordScanSource(m_acqsource);
            DeviceControlsStatus(false);
			ConnectToSource();
            DisplayTWAINSources();
            DeviceControlsStatus(true);

            ApplyNewName();

            m_cbacquiretypeindexchangedon = false;
        }

        /// <summary>
        /// Disabling a focused button moves focus away, so the previously active control is
        /// reselected right after, best-effort.
        /// </summary>
        private void DeviceControlsEnabled(bool enabled)
        {
            Control activectl = this.ActiveControl;
            btnBarcodes.Enabled = enabled;
            btnDeviceProperties.Enabled = enabled;
            btnStorageFormat.Enabled = enabled;
            btnDeshade.Enabled = enabled;
            btnDeskew.Enabled = enabled;
            btnDespeckle.Enabled = enabled;
            btnLineRemoval.Enabled = enabled;
            btnEdgeEnhance.Enabled = enabled;
            btnStreakRemoval.Enabled = enabled;
            btnBBRemoval.Enabled = enabled;
            if (activectl != null)
                TrySelectActiveControl(activectl);
            lblBarcodes.Enabled = enabled;
            lblBBRemoval.Enabled = enabled;
            lblDeshade.Enabled = enabled;
            lblDeskew.Enabled = enabled;
            lblDespeckle.Enabled = enabled;
            lblDeviceProperties.Enabled = enabled;
            lblEdgeEnhance.Enabled = enabled;
            lblStorageFormat.Enabled = enabled;
            lblLineRemoval.Enabled = enabled;
            lblStreakRemoval.Enabled = enabled;
        }

        /// <summary>
        /// With false, disables every device button and shows the waiting text. With true, queries
        /// each setting for the selected type. For Kofax, a failed query leaves the button enabled
        /// with the failure text, so the settings can still be opened. A query reporting no
        /// capability disables the button. Other types have no clean-up settings, so those buttons
        /// are disabled.
        /// </summary>
        private void DeviceControlsStatus(bool bconnected)
        {
            string strfailerror = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_FailedToAttainDeviceStatus", "Failed to attain status");
            bool bcapability = false;
            string strstatus = "";
            if (!bconnected)
            {
                DeviceControlsEnabled(false);

                lblBarcodes.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Device_Waiting","Waiting ...");
                lblBBRemoval.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Device_Waiting", "Waiting ...");
                lblDeshade.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Device_Waiting", "Waiting ...");
                lblDeskew.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Device_Waiting", "Waiting ...");
                lblDespeckle.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Device_Waiting", "Waiting ...");
                lblDeviceProperties.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Device_Waiting", "Waiting ...");
                lblEdgeEnhance.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Device_Waiting", "Waiting ...");
                lblStorageFormat.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Device_Waiting", "Waiting ...");
                lblLineRemoval.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Device_Waiting", "Waiting ...");
                lblStreakRemoval.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Device_Waiting", "Waiting ...");
            }
            else
            {
                // Device Properties Status
                if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "Kofax".ToUpper())
                {
                    btnDeviceProperties.Enabled = true;
                    lblDeviceProperties.Enabled = true;
                    if (m_acqsource.FileImport)
                    {
                        m_acquire.kfxFimpDeviceData(ref strstatus);
                        lblDeviceProperties.Text = strstatus;                        
                    }
                    else
                    {
                        if (!m_acquire.kfxDeviceData(ref strstatus))
                            lblDeviceProperties.Text = strfailerror;
                        else
                            lblDeviceProperties.Text = strstatus;
                    }
                }
                else 
                        if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "DbTWAIN".ToUpper())
                        {
                            btnDeviceProperties.Enabled = true;
                            lblDeviceProperties.Enabled = true;
                            m_acquire.twnDeviceData(m_twainprops, ref strstatus);
                            lblDeviceProperties.Text = strstatus;
                        }
                        else
                        {
                            btnDeviceProperties.Enabled = true;
                            lblDeviceProperties.Enabled = true;
                            m_acquire.fimpDeviceData(m_fimpprops, ref strstatus);
                            lblDeviceProperties.Text = strstatus;
                        }

                // Storage Format status
                if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "Kofax".ToUpper())
                {
                    lblStorageFormat.Enabled = true;
                    btnStorageFormat.Enabled = true;
                    
                    if (!m_acquire.kfxGetStorageFormatData(ref strstatus))
                        lblStorageFormat.Text = strfailerror;
                    else
                        lblStorageFormat.Text = strstatus;
                }
                else
                {
                    if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "DbTWAIN".ToUpper())
                    {
                        // The TWAIN storage format is fixed, so the button is disabled and the
                        // label names the format.
                        lblStorageFormat.Enabled = false;
                        btnStorageFormat.Enabled = false;
                        lblStorageFormat.Text = "Tif Group 4 hard coded";
                    }
                    else
                    {
                        lblStorageFormat.Enabled = false;
                        btnStorageFormat.Enabled = false;
                    }
                }

                // Barcode Status
                if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "Kofax".ToUpper())
                {
                    // If the Kofax channel has no barcode capability, the separate barcode engines
                    // are used instead. With neither AbFr nor BI enabled, barcodes show as
                    // unavailable.
                    if (!m_acquire.kfxBarcodeData(ref bcapability, ref strstatus))
                    {
                        btnBarcodes.Enabled = true;
                        lblBarcodes.Enabled = true;
                        lblBarcodes.Text = strfailerror;
                    }
                    else
                    {
                        if (!bcapability)
                        {
                            m_acquire.SepModuleBarcodeData(m_bibarcodeprops, m_abfrbarcodeprops, ref strstatus);
                            if (m_acquire.AbFrEnabled() || m_acquire.BIEnabled())
                            {
                                btnBarcodes.Enabled = true;
                                lblBarcodes.Enabled = true;
                                lblBarcodes.Text = strstatus;
                            }
                            else
                            {
                                btnBarcodes.Enabled = false;
                                lblBarcodes.Enabled = false;
                                lblBarcodes.Text = "Not Available";
                            }
                        }
                        else
                        {
                            btnBarcodes.Enabled = true;
                            lblBarcodes.Enabled = true;
                            lblBarcodes.Text = strstatus;
                        }
                    }
                }
                else
                {
                    if (m_acquire.AbFrEnabled() || m_acquire.BIEnabled())
                    {
                        m_acquire.SepModuleBarcodeData(m_bibarcodeprops, m_abfrbarcodeprops, ref strstatus);
                        btnBarcodes.Enabled = true;
                        lblBarcodes.Enabled = true;
                        lblBarcodes.Text = strstatus;
                    }
                    else
                    {
                        btnBarcodes.Enabled = false;
                        lblBarcodes.Enabled = false;
                        lblBarcodes.Text = "Not Available";
                    }
                }

                // Deskew status
                if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "Kofax".ToUpper())
                {
                    if (!m_acquire.kfxDeskewData(ref bcapability, ref strstatus))
                    {
                        btnDeskew.Enabled = true;
                        lblDeskew.Enabled = true;
                        lblDeskew.Text = strfailerror;
                    }
                    else
                    {
                        btnDeskew.Enabled = bcapability;
                        lblDeskew.Enabled = bcapability;
                        if (!bcapability)
                            lblDeskew.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_NoCapability", "No capability");
                        else
                            lblDeskew.Text = strstatus;
                    }
                }
                else
                {
                    btnDeskew.Enabled = false;
                    lblDeskew.Enabled = false;
                    lblDeskew.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_NoCapability", "No capability");
                }

                // Black Border Removal status
                if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "Kofax".ToUpper())
                {
                    if (!m_acquire.kfxBlackBorderRemovalData(ref bcapability, ref strstatus))
                    {
                        btnBBRemoval.Enabled = true;
                        lblBBRemoval.Enabled = true;
                        lblBBRemoval.Text = strfailerror;
                    }
                    else
                    {
                        btnBBRemoval.Enabled = bcapability;
                        lblBBRemoval.Enabled = bcapability;
                        if (!bcapability)
                            lblBBRemoval.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_NoCapability", "No capability");
                        else
                            lblBBRemoval.Text = strstatus;
                    }
                }
                else
                {
                    btnBBRemoval.Enabled = false;
                    lblBBRemoval.Enabled = false;
                    lblBBRemoval.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_NoCapability", "No capability");
                }

                // Deshade status
                if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "Kofax".ToUpper())
                {
                    if (!m_acquire.kfxDeshadeData(ref bcapability, ref strstatus))
                    {
                        btnDeshade.Enabled = true;
                        lblDeshade.Enabled = true;
                        lblDeshade.Text = strfailerror;
                    }
                    else
                    {
                        btnDeshade.Enabled = bcapability;
                        lblDeshade.Enabled = bcapability;
                        if (!bcapability)
                            lblDeshade.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_NoCapability", "No capability");
                        else
                            lblDeshade.Text = strstatus;
                    }
                }
                else
                {
                    btnDeshade.Enabled = false;
                    lblDeshade.Enabled = false;
                    lblDeshade.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_NoCapability", "No capability");
                }

                // Despeckle status
                if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "Kofax".ToUpper())
                {
                    if (!m_acquire.kfxDespeckleData(ref bcapability, ref strstatus))
                    {
                        btnDespeckle.Enabled = true;
                        lblDespeckle.Enabled = true;
                        lblDespeckle.Text = strfailerror;
                    }
                    else
                    {
                        btnDespeckle.Enabled = bcapability;
                        lblDespeckle.Enabled = bcapability;
                        if (!bcapability)
                            lblDespeckle.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_NoCapability", "No capability");
                        else
                            lblDespeckle.Text = strstatus;
                    }
                }
                else
                {
                    btnDespeckle.Enabled = false;
                    lblDespeckle.Enabled = false;
                    lblDespeckle.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_NoCapability", "No capability");
                }

                // Edge Enhance status
                if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "Kofax".ToUpper())
                {
                    if (!m_acquire.kfxEdgeEnhancementData(ref bcapability, ref strstatus))
                    {
                        btnEdgeEnhance.Enabled = true;
                        lblEdgeEnhance.Enabled = true;
                        lblEdgeEnhance.Text = strfailerror;
                    }
                    else
                    {
                        btnEdgeEnhance.Enabled = bcapability;
                        lblEdgeEnhance.Enabled = bcapability;
                        if (!bcapability)
                            lblEdgeEnhance.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_NoCapability", "No capability");
                        else
                            lblEdgeEnhance.Text = strstatus;
                    }
                }
                else
                {
                    btnEdgeEnhance.Enabled = false;
                    lblEdgeEnhance.Enabled = false;
                    lblEdgeEnhance.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_NoCapability", "No capability");
                }

                // Line Removal status
                if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "Kofax".ToUpper())
                {
                    if (!m_acquire.kfxLineRemovalData(ref bcapability, ref strstatus))
                    {
                        btnLineRemoval.Enabled = true;
                        lblLineRemoval.Enabled = true;
                        lblLineRemoval.Text = strfailerror;
                    }
                    else
                    {
                        btnLineRemoval.Enabled = bcapability;
                        lblLineRemoval.Enabled = bcapability;
                        if (!bcapability)
                            lblLineRemoval.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_NoCapability", "No capability");
                        else
                            lblLineRemoval.Text = strstatus;
                    }
                }
                else
                {
                    btnLineRemoval.Enabled = false;
                    lblLineRemoval.Enabled = false;
                    lblLineRemoval.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_NoCapability", "No capability");
                }

                // Streak removal status
                if (AquireSourceNameFromSourceDisplayName(cbAcquireType.Text).ToUpper() == "Kofax".ToUpper())
                {
                    if (!m_acquire.kfxStreakRemovalData(ref bcapability, ref strstatus))
                    {
                        btnStreakRemoval.Enabled = true;
                        lblStreakRemoval.Enabled = true;
                        lblStreakRemoval.Text = strfailerror;
                    }
                    else
                    {
                        btnStreakRemoval.Enabled = bcapability;
                        lblStreakRemoval.Enabled = bcapability;
                        if (!bcapability)
                            lblStreakRemoval.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_NoCapability", "No capability");
                        else
                            lblStreakRemoval.Text = strstatus;
                    }
                }
                else
                {
                    btnStreakRemoval.Enabled = false;
                    lblStreakRemoval.Enabled = false;
                    lblStreakRemoval.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_NoCapability", "No capability");
                }
            }
        }

		/// <summary>
		/// Cancelling the browser leaves the folder text unchanged.
		/// </summary>
		private void btnFolder_Click(object sender, System.EventArgs e)
		{
            folderBrowserDialog1.RootFolder = Environment.SpecialFolder.Desktop;
            folderBrowserDialog1.ShowNewFolderButton = true;
            DialogResult result = folderBrowserDialog1.ShowDialog();
            if (result == DialogResult.OK)
            {
                txtFileImport.Text = folderBrowserDialog1.SelectedPath;
            }
		}

        /// <summary>
        /// Layout is redone after visibility, because the advanced group changes which rows exist
        /// and the form height.
        /// </summary>
        private void btnAdvanced_Click(object sender, System.EventArgs e)
        {
            m_advexpanded = !m_advexpanded;
            if (m_advexpanded) btnAdvanced.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Advanced_Collapse", "Advanced <<");
            else btnAdvanced.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Advanced_Expand", "Advanced >>");
            ControlsVisibility();
            ControlsLayout();
        }

        private void cbTWAINSource_SelectedIndexChanged(object sender, System.EventArgs e)
        {

        }

        private void lblTWAINSource_Click(object sender, System.EventArgs e)
        {

        }

        /// <summary>
        /// Saves in either mode and, when the save succeeds, clears the dirty flag, which disables
        /// Save Settings until the next device change.
        /// </summary>
        private void cmdSave_Click(object sender, System.EventArgs e)
        {
            if (!m_acquire.SaveProperties(m_acqsource, m_twainprops, m_fimpprops, m_bibarcodeprops, m_abfrbarcodeprops))
            {
                MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Err_FailedToSaveSource", "Failed to save source properties, check sources folder availability/permissions."), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            m_devicesettingsdirty = false;
            ActionButtonsEnabled(true);
        }

        /// <summary>
        /// Everything is disabled while a modal device dialog runs, so no second action can start.
        /// </summary>
        private void PreModalActionControls()
        {
            ActionButtonsEnabled(false);
            GeneralControlsEnabled(false);
            DeviceControlsEnabled(false);
        }

        /// <summary>
        /// Status is re-queried before re-enabling, since the dialog may have changed the settings
        /// it reports.
        /// </summary>
        private void PostModalActionControls()
        {
            DeviceControlsStatus(true);
            GeneralControlsEnabled(true);
            ActionButtonsEnabled(true);
        }

        /// <summary>
        /// Same re-entry guard as the device buttons, but a preview does not mark settings dirty.
        /// </summary>
        private void cmdPreview_Click(object sender, System.EventArgs e)
        {
            if (m_deviceprocessing)
                return;
            m_deviceprocessing = true;
            PreModalActionControls();
            Preview();
            PostModalActionControls();
            m_deviceprocessing = false;
        }

        /// <summary>
        /// Acquires into m_targetfolder and shows only the first page's front image and its
        /// barcodes. An empty result returns silently; a discarded front or a missing file name
        /// gets a message.
        /// </summary>
        private void Preview()
        {
            // Barcodes are numbered from 1 in the listing.
            int barcodeindex = 1;
            List<Page> acquiredpages = null;
            frmPreview frmpreview;
            acquiredpages = m_acquire.ImageAcquire(m_acqsource, false, true, true, m_targetfolder, m_colorpermitted, true, false);
            if (acquiredpages.Count == 0)
            {
                return;
            }
            if (acquiredpages[0].FrontDiscarded || string.IsNullOrEmpty(acquiredpages[0].FrontFileName))
            {
                MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Err_NoDataAcquired", "No data was acquired, check discard level"), errortitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return;
            }

            frmpreview = new frmPreview();
            frmpreview.LoadFile(acquiredpages[0].FrontFileName);
            frmpreview.AppendText("Filename:" + acquiredpages[0].FrontFileName + "\r\n");
            if (acquiredpages[0].FrontBarcodes.Count == 0)
            {
                frmpreview.AppendText("No barcodes detected\r\n");
            }
            else
            {
                frmpreview.AppendText("Barcodes detected:" + acquiredpages[0].FrontBarcodes.Count + "\r\n");
                foreach (Barcode b in acquiredpages[0].FrontBarcodes)
                {
                    frmpreview.AppendText("Barcode" + barcodeindex + " value:" + b.Value + "\r\n");
                    frmpreview.AppendText("Barcode" + barcodeindex + " type:" + b.Type + "\r\n");
                    frmpreview.AppendText("Barcode" + barcodeindex + " type:" + b.RecognitionSource.ToString() + "\r\n");
                    frmpreview.AppendText("Barcode" + barcodeindex + " left:" + b.Left + "\r\n");
                    frmpreview.AppendText("Barcode" + barcodeindex + " top:" + b.Top + "\r\n");
                    barcodeindex++;
                }
            }
            frmpreview.ShowDialog();
        }

        private void btnPostImportBrowse_Click(object sender, System.EventArgs e)
        {
            folderBrowserDialog1.RootFolder = Environment.SpecialFolder.Desktop;
            folderBrowserDialog1.ShowNewFolderButton = true;
            DialogResult result = folderBrowserDialog1.ShowDialog();
            if (result == DialogResult.OK)
            {
                txtPostImport.Text = folderBrowserDialog1.SelectedPath;
            }

        }

        private void frmdbacScanSourceConfig_Load(object sender, System.EventArgs e)
        {

        }

        private void lblAcquireType_Click(object sender, System.EventArgs e)
        {

        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.lblAcquireType = new System.Windows.Forms.Label();
            this.txtFileImport = new System.Windows.Forms.TextBox();
            this.lblFileImport = new System.Windows.Forms.Label();
            this.cmdOK = new System.Windows.Forms.Button();
            this.cmdCancel = new System.Windows.Forms.Button();
            this.txtName = new System.Windows.Forms.TextBox();
            this.lblSourceName = new System.Windows.Forms.Label();
            this.lblKofaxChannel = new System.Windows.Forms.Label();
            this.cbKofaxChannel = new System.Windows.Forms.ComboBox();
            this.btnDeviceProperties = new System.Windows.Forms.Button();
            this.btnStorageFormat = new System.Windows.Forms.Button();
            this.btnBarcodes = new System.Windows.Forms.Button();
            this.btnDeskew = new System.Windows.Forms.Button();
            this.btnBBRemoval = new System.Windows.Forms.Button();
            this.btnDeshade = new System.Windows.Forms.Button();
            this.btnDespeckle = new System.Windows.Forms.Button();
            this.btnEdgeEnhance = new System.Windows.Forms.Button();
            this.btnLineRemoval = new System.Windows.Forms.Button();
            this.btnStreakRemoval = new System.Windows.Forms.Button();
            this.lblDeviceProperties = new System.Windows.Forms.Label();
            this.lblDeskew = new System.Windows.Forms.Label();
            this.lblBBRemoval = new System.Windows.Forms.Label();
            this.lblDeshade = new System.Windows.Forms.Label();
            this.lblDespeckle = new System.Windows.Forms.Label();
            this.lblEdgeEnhance = new System.Windows.Forms.Label();
            this.lblLineRemoval = new System.Windows.Forms.Label();
            this.lblStreakRemoval = new System.Windows.Forms.Label();
            this.lblStorageFormat = new System.Windows.Forms.Label();
            this.lblBarcodes = new System.Windows.Forms.Label();
            this.cbAcquireType = new System.Windows.Forms.ComboBox();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.folderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
            this.btnBrowse = new System.Windows.Forms.Button();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.btnAdvanced = new System.Windows.Forms.Button();
            this.cbTWAINSource = new System.Windows.Forms.ComboBox();
            this.lblTWAINSource = new System.Windows.Forms.Label();
            this.cmdSave = new System.Windows.Forms.Button();
            this.txtKofaxChannel = new System.Windows.Forms.TextBox();
            this.txtTWAINSource = new System.Windows.Forms.TextBox();
            this.txtAcquireType = new System.Windows.Forms.TextBox();
            this.cmdPreview = new System.Windows.Forms.Button();
            this.txtPostImport = new System.Windows.Forms.TextBox();
            this.lblPostImport = new System.Windows.Forms.Label();
            this.btnPostImportBrowse = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.SuspendLayout();
            // 
            // lblAcquireType
            // 
            this.lblAcquireType.AutoSize = true;
            this.lblAcquireType.Location = new System.Drawing.Point(172, 58);
            this.lblAcquireType.Name = "lblAcquireType";
            this.lblAcquireType.Size = new System.Drawing.Size(85, 13);
            this.lblAcquireType.TabIndex = 6;
            this.lblAcquireType.Text = "Acquisition Type";
            this.lblAcquireType.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.lblAcquireType.Click += new System.EventHandler(this.lblAcquireType_Click);
            // 
            // txtFileImport
            // 
            this.txtFileImport.Location = new System.Drawing.Point(27, 95);
            this.txtFileImport.Name = "txtFileImport";
            this.txtFileImport.Size = new System.Drawing.Size(436, 20);
            this.txtFileImport.TabIndex = 9;
            // 
            // lblFileImport
            // 
            this.lblFileImport.AutoSize = true;
            this.lblFileImport.Location = new System.Drawing.Point(24, 79);
            this.lblFileImport.Name = "lblFileImport";
            this.lblFileImport.Size = new System.Drawing.Size(100, 13);
            this.lblFileImport.TabIndex = 8;
            this.lblFileImport.Text = "File Import Directory";
            this.lblFileImport.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // cmdOK
            // 
            this.cmdOK.Location = new System.Drawing.Point(291, 486);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.Size = new System.Drawing.Size(75, 23);
            this.cmdOK.TabIndex = 40;
            this.cmdOK.Text = "OK";
            this.cmdOK.UseVisualStyleBackColor = true;
            this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
            // 
            // cmdCancel
            // 
            this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdCancel.Location = new System.Drawing.Point(372, 486);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.Size = new System.Drawing.Size(75, 23);
            this.cmdCancel.TabIndex = 41;
            this.cmdCancel.Text = "Cancel";
            this.cmdCancel.UseVisualStyleBackColor = true;
            this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
            // 
            // txtName
            // 
            this.txtName.Location = new System.Drawing.Point(27, 21);
            this.txtName.Name = "txtName";
            this.txtName.Size = new System.Drawing.Size(436, 20);
            this.txtName.TabIndex = 3;
            this.txtName.TextChanged += new System.EventHandler(this.txtName_TextChanged);
            // 
            // lblSourceName
            // 
            this.lblSourceName.AutoSize = true;
            this.lblSourceName.Location = new System.Drawing.Point(24, 5);
            this.lblSourceName.Name = "lblSourceName";
            this.lblSourceName.Size = new System.Drawing.Size(35, 13);
            this.lblSourceName.TabIndex = 2;
            this.lblSourceName.Text = "Name";
            this.lblSourceName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblKofaxChannel
            // 
            this.lblKofaxChannel.AutoSize = true;
            this.lblKofaxChannel.Location = new System.Drawing.Point(24, 118);
            this.lblKofaxChannel.Name = "lblKofaxChannel";
            this.lblKofaxChannel.Size = new System.Drawing.Size(76, 13);
            this.lblKofaxChannel.TabIndex = 14;
            this.lblKofaxChannel.Text = "Kofax Channel";
            this.lblKofaxChannel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // cbKofaxChannel
            // 
            this.cbKofaxChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbKofaxChannel.FormattingEnabled = true;
            this.cbKofaxChannel.ItemHeight = 13;
            this.cbKofaxChannel.Location = new System.Drawing.Point(27, 134);
            this.cbKofaxChannel.Name = "cbKofaxChannel";
            this.cbKofaxChannel.Size = new System.Drawing.Size(436, 21);
            this.cbKofaxChannel.TabIndex = 15;
            this.cbKofaxChannel.SelectedIndexChanged += new System.EventHandler(this.cbKofaxChannel_SelectedIndexChanged);
            // 
            // btnDeviceProperties
            // 
            this.btnDeviceProperties.Location = new System.Drawing.Point(27, 200);
            this.btnDeviceProperties.Name = "btnDeviceProperties";
            this.btnDeviceProperties.Size = new System.Drawing.Size(126, 23);
            this.btnDeviceProperties.TabIndex = 20;
            this.btnDeviceProperties.Text = "Device Properties";
            this.btnDeviceProperties.UseVisualStyleBackColor = true;
            this.btnDeviceProperties.Click += new System.EventHandler(this.btnDeviceProperties_Click);
            // 
            // btnStorageFormat
            // 
            this.btnStorageFormat.Location = new System.Drawing.Point(27, 258);
            this.btnStorageFormat.Name = "btnStorageFormat";
            this.btnStorageFormat.Size = new System.Drawing.Size(126, 23);
            this.btnStorageFormat.TabIndex = 24;
            this.btnStorageFormat.Text = "Storage Format";
            this.btnStorageFormat.UseVisualStyleBackColor = true;
            this.btnStorageFormat.Click += new System.EventHandler(this.btnStorageFormat_Click);
            // 
            // btnBarcodes
            // 
            this.btnBarcodes.Location = new System.Drawing.Point(27, 229);
            this.btnBarcodes.Name = "btnBarcodes";
            this.btnBarcodes.Size = new System.Drawing.Size(126, 23);
            this.btnBarcodes.TabIndex = 22;
            this.btnBarcodes.Text = "Barcodes";
            this.btnBarcodes.UseVisualStyleBackColor = true;
            this.btnBarcodes.Click += new System.EventHandler(this.btnBarcodes_Click);
            // 
            // btnDeskew
            // 
            this.btnDeskew.Location = new System.Drawing.Point(27, 287);
            this.btnDeskew.Name = "btnDeskew";
            this.btnDeskew.Size = new System.Drawing.Size(126, 23);
            this.btnDeskew.TabIndex = 26;
            this.btnDeskew.Text = "Deskew";
            this.btnDeskew.UseVisualStyleBackColor = true;
            this.btnDeskew.Click += new System.EventHandler(this.btnDeskew_Click);
            // 
            // btnBBRemoval
            // 
            this.btnBBRemoval.Location = new System.Drawing.Point(27, 316);
            this.btnBBRemoval.Name = "btnBBRemoval";
            this.btnBBRemoval.Size = new System.Drawing.Size(126, 23);
            this.btnBBRemoval.TabIndex = 28;
            this.btnBBRemoval.Text = "Black Border Removal";
            this.btnBBRemoval.UseVisualStyleBackColor = true;
            this.btnBBRemoval.Click += new System.EventHandler(this.btnBBRemoval_Click);
            // 
            // btnDeshade
            // 
            this.btnDeshade.Location = new System.Drawing.Point(27, 345);
            this.btnDeshade.Name = "btnDeshade";
            this.btnDeshade.Size = new System.Drawing.Size(126, 23);
            this.btnDeshade.TabIndex = 30;
            this.btnDeshade.Text = "Deshade";
            this.btnDeshade.UseVisualStyleBackColor = true;
            this.btnDeshade.Click += new System.EventHandler(this.btnDeshade_Click);
            // 
            // btnDespeckle
            // 
            this.btnDespeckle.Location = new System.Drawing.Point(27, 374);
            this.btnDespeckle.Name = "btnDespeckle";
            this.btnDespeckle.Size = new System.Drawing.Size(126, 23);
            this.btnDespeckle.TabIndex = 32;
            this.btnDespeckle.Text = "Despeckle";
            this.btnDespeckle.UseVisualStyleBackColor = true;
            this.btnDespeckle.Click += new System.EventHandler(this.btnDespeckle_Click);
            // 
            // btnEdgeEnhance
            // 
            this.btnEdgeEnhance.Location = new System.Drawing.Point(27, 403);
            this.btnEdgeEnhance.Name = "btnEdgeEnhance";
            this.btnEdgeEnhance.Size = new System.Drawing.Size(126, 23);
            this.btnEdgeEnhance.TabIndex = 34;
            this.btnEdgeEnhance.Text = "Edge Enhance";
            this.btnEdgeEnhance.UseVisualStyleBackColor = true;
            this.btnEdgeEnhance.Click += new System.EventHandler(this.btnEdgeEnhance_Click);
            // 
            // btnLineRemoval
            // 
            this.btnLineRemoval.Location = new System.Drawing.Point(27, 432);
            this.btnLineRemoval.Name = "btnLineRemoval";
            this.btnLineRemoval.Size = new System.Drawing.Size(126, 23);
            this.btnLineRemoval.TabIndex = 36;
            this.btnLineRemoval.Text = "Line Removal";
            this.btnLineRemoval.UseVisualStyleBackColor = true;
            this.btnLineRemoval.Click += new System.EventHandler(this.btnLineRemoval_Click);
            // 
            // btnStreakRemoval
            // 
            this.btnStreakRemoval.Location = new System.Drawing.Point(27, 461);
            this.btnStreakRemoval.Name = "btnStreakRemoval";
            this.btnStreakRemoval.Size = new System.Drawing.Size(126, 23);
            this.btnStreakRemoval.TabIndex = 38;
            this.btnStreakRemoval.Text = "Streak Removal";
            this.btnStreakRemoval.UseVisualStyleBackColor = true;
            this.btnStreakRemoval.Click += new System.EventHandler(this.btnStreakRemoval_Click);
            // 
            // lblDeviceProperties
            // 
            this.lblDeviceProperties.AutoSize = true;
            this.lblDeviceProperties.Location = new System.Drawing.Point(172, 205);
            this.lblDeviceProperties.Name = "lblDeviceProperties";
            this.lblDeviceProperties.Size = new System.Drawing.Size(55, 13);
            this.lblDeviceProperties.TabIndex = 21;
            this.lblDeviceProperties.Text = "Waiting ...";
            this.lblDeviceProperties.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblDeskew
            // 
            this.lblDeskew.AutoSize = true;
            this.lblDeskew.Location = new System.Drawing.Point(172, 292);
            this.lblDeskew.Name = "lblDeskew";
            this.lblDeskew.Size = new System.Drawing.Size(55, 13);
            this.lblDeskew.TabIndex = 27;
            this.lblDeskew.Text = "Waiting ...";
            this.lblDeskew.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblBBRemoval
            // 
            this.lblBBRemoval.AutoSize = true;
            this.lblBBRemoval.Location = new System.Drawing.Point(172, 321);
            this.lblBBRemoval.Name = "lblBBRemoval";
            this.lblBBRemoval.Size = new System.Drawing.Size(55, 13);
            this.lblBBRemoval.TabIndex = 29;
            this.lblBBRemoval.Text = "Waiting ...";
            this.lblBBRemoval.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblDeshade
            // 
            this.lblDeshade.AutoSize = true;
            this.lblDeshade.Location = new System.Drawing.Point(172, 350);
            this.lblDeshade.Name = "lblDeshade";
            this.lblDeshade.Size = new System.Drawing.Size(55, 13);
            this.lblDeshade.TabIndex = 31;
            this.lblDeshade.Text = "Waiting ...";
            this.lblDeshade.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblDespeckle
            // 
            this.lblDespeckle.AutoSize = true;
            this.lblDespeckle.Location = new System.Drawing.Point(172, 379);
            this.lblDespeckle.Name = "lblDespeckle";
            this.lblDespeckle.Size = new System.Drawing.Size(55, 13);
            this.lblDespeckle.TabIndex = 33;
            this.lblDespeckle.Text = "Waiting ...";
            this.lblDespeckle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblEdgeEnhance
            // 
            this.lblEdgeEnhance.AutoSize = true;
            this.lblEdgeEnhance.Location = new System.Drawing.Point(172, 408);
            this.lblEdgeEnhance.Name = "lblEdgeEnhance";
            this.lblEdgeEnhance.Size = new System.Drawing.Size(55, 13);
            this.lblEdgeEnhance.TabIndex = 35;
            this.lblEdgeEnhance.Text = "Waiting ...";
            this.lblEdgeEnhance.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblLineRemoval
            // 
            this.lblLineRemoval.AutoSize = true;
            this.lblLineRemoval.Location = new System.Drawing.Point(172, 437);
            this.lblLineRemoval.Name = "lblLineRemoval";
            this.lblLineRemoval.Size = new System.Drawing.Size(55, 13);
            this.lblLineRemoval.TabIndex = 37;
            this.lblLineRemoval.Text = "Waiting ...";
            this.lblLineRemoval.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblStreakRemoval
            // 
            this.lblStreakRemoval.AutoSize = true;
            this.lblStreakRemoval.Location = new System.Drawing.Point(172, 466);
            this.lblStreakRemoval.Name = "lblStreakRemoval";
            this.lblStreakRemoval.Size = new System.Drawing.Size(55, 13);
            this.lblStreakRemoval.TabIndex = 39;
            this.lblStreakRemoval.Text = "Waiting ...";
            this.lblStreakRemoval.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblStorageFormat
            // 
            this.lblStorageFormat.AutoSize = true;
            this.lblStorageFormat.Location = new System.Drawing.Point(172, 263);
            this.lblStorageFormat.Name = "lblStorageFormat";
            this.lblStorageFormat.Size = new System.Drawing.Size(55, 13);
            this.lblStorageFormat.TabIndex = 25;
            this.lblStorageFormat.Text = "Waiting ...";
            this.lblStorageFormat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblBarcodes
            // 
            this.lblBarcodes.AutoSize = true;
            this.lblBarcodes.Location = new System.Drawing.Point(172, 234);
            this.lblBarcodes.Name = "lblBarcodes";
            this.lblBarcodes.Size = new System.Drawing.Size(55, 13);
            this.lblBarcodes.TabIndex = 23;
            this.lblBarcodes.Text = "Waiting ...";
            this.lblBarcodes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // cbAcquireType
            // 
            this.cbAcquireType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbAcquireType.FormattingEnabled = true;
            this.cbAcquireType.Location = new System.Drawing.Point(301, 54);
            this.cbAcquireType.Name = "cbAcquireType";
            this.cbAcquireType.Size = new System.Drawing.Size(162, 21);
            this.cbAcquireType.TabIndex = 4;
            this.cbAcquireType.SelectedIndexChanged += new System.EventHandler(this.cbAcquireType_SelectedIndexChanged);
            // 
            // errorProvider1
            // 
            this.errorProvider1.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.errorProvider1.ContainerControl = this;
            // 
            // btnBrowse
            // 
            this.btnBrowse.Location = new System.Drawing.Point(469, 93);
            this.btnBrowse.Name = "btnBrowse";
            this.btnBrowse.Size = new System.Drawing.Size(27, 23);
            this.btnBrowse.TabIndex = 10;
            this.btnBrowse.Text = "...";
            this.btnBrowse.UseVisualStyleBackColor = true;
            this.btnBrowse.Click += new System.EventHandler(this.btnFolder_Click);
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // btnAdvanced
            // 
            this.btnAdvanced.Location = new System.Drawing.Point(27, 53);
            this.btnAdvanced.Name = "btnAdvanced";
            this.btnAdvanced.Size = new System.Drawing.Size(97, 23);
            this.btnAdvanced.TabIndex = 7;
            this.btnAdvanced.Text = "Advanced >>";
            this.btnAdvanced.UseVisualStyleBackColor = true;
            this.btnAdvanced.Click += new System.EventHandler(this.btnAdvanced_Click);
            // 
            // cbTWAINSource
            // 
            this.cbTWAINSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbTWAINSource.FormattingEnabled = true;
            this.cbTWAINSource.ItemHeight = 13;
            this.cbTWAINSource.Location = new System.Drawing.Point(27, 174);
            this.cbTWAINSource.Name = "cbTWAINSource";
            this.cbTWAINSource.Size = new System.Drawing.Size(436, 21);
            this.cbTWAINSource.TabIndex = 15;
            this.cbTWAINSource.SelectedIndexChanged += new System.EventHandler(this.cbTWAINSource_SelectedIndexChanged);
            // 
            // lblTWAINSource
            // 
            this.lblTWAINSource.AutoSize = true;
            this.lblTWAINSource.Location = new System.Drawing.Point(24, 158);
            this.lblTWAINSource.Name = "lblTWAINSource";
            this.lblTWAINSource.Size = new System.Drawing.Size(78, 13);
            this.lblTWAINSource.TabIndex = 17;
            this.lblTWAINSource.Text = "Device Source";
            this.lblTWAINSource.Click += new System.EventHandler(this.lblTWAINSource_Click);
            // 
            // cmdSave
            // 
            this.cmdSave.Location = new System.Drawing.Point(29, 486);
            this.cmdSave.Name = "cmdSave";
            this.cmdSave.Size = new System.Drawing.Size(95, 23);
            this.cmdSave.TabIndex = 42;
            this.cmdSave.Text = "Save Settings";
            this.cmdSave.UseVisualStyleBackColor = true;
            this.cmdSave.Click += new System.EventHandler(this.cmdSave_Click);
            // 
            // txtKofaxChannel
            // 
            this.txtKofaxChannel.Location = new System.Drawing.Point(488, 134);
            this.txtKofaxChannel.Name = "txtKofaxChannel";
            this.txtKofaxChannel.ReadOnly = true;
            this.txtKofaxChannel.Size = new System.Drawing.Size(26, 20);
            this.txtKofaxChannel.TabIndex = 16;
            // 
            // txtTWAINSource
            // 
            this.txtTWAINSource.Location = new System.Drawing.Point(488, 175);
            this.txtTWAINSource.Name = "txtTWAINSource";
            this.txtTWAINSource.ReadOnly = true;
            this.txtTWAINSource.Size = new System.Drawing.Size(26, 20);
            this.txtTWAINSource.TabIndex = 19;
            // 
            // txtAcquireType
            // 
            this.txtAcquireType.Location = new System.Drawing.Point(488, 54);
            this.txtAcquireType.Name = "txtAcquireType";
            this.txtAcquireType.ReadOnly = true;
            this.txtAcquireType.Size = new System.Drawing.Size(26, 20);
            this.txtAcquireType.TabIndex = 5;
            // 
            // cmdPreview
            // 
            this.cmdPreview.Location = new System.Drawing.Point(130, 486);
            this.cmdPreview.Name = "cmdPreview";
            this.cmdPreview.Size = new System.Drawing.Size(75, 23);
            this.cmdPreview.TabIndex = 43;
            this.cmdPreview.Text = "Preview";
            this.cmdPreview.UseVisualStyleBackColor = true;
            this.cmdPreview.Click += new System.EventHandler(this.cmdPreview_Click);
            // 
            // txtPostImport
            // 
            this.txtPostImport.Location = new System.Drawing.Point(349, 322);
            this.txtPostImport.Name = "txtPostImport";
            this.txtPostImport.Size = new System.Drawing.Size(114, 20);
            this.txtPostImport.TabIndex = 12;
            this.txtPostImport.Visible = false;
            // 
            // lblPostImport
            // 
            this.lblPostImport.AutoSize = true;
            this.lblPostImport.Location = new System.Drawing.Point(346, 306);
            this.lblPostImport.Name = "lblPostImport";
            this.lblPostImport.Size = new System.Drawing.Size(105, 13);
            this.lblPostImport.TabIndex = 11;
            this.lblPostImport.Text = "Post Import Directory";
            this.lblPostImport.Visible = false;
            // 
            // btnPostImportBrowse
            // 
            this.btnPostImportBrowse.Location = new System.Drawing.Point(469, 319);
            this.btnPostImportBrowse.Name = "btnPostImportBrowse";
            this.btnPostImportBrowse.Size = new System.Drawing.Size(26, 23);
            this.btnPostImportBrowse.TabIndex = 13;
            this.btnPostImportBrowse.Text = "...";
            this.btnPostImportBrowse.UseVisualStyleBackColor = true;
            this.btnPostImportBrowse.Visible = false;
            this.btnPostImportBrowse.Click += new System.EventHandler(this.btnPostImportBrowse_Click);
            // 
            // frmdbacScanSourceConfig
            // 
            this.AcceptButton = this.cmdOK;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.CancelButton = this.cmdCancel;
            this.ClientSize = new System.Drawing.Size(517, 512);
            this.Controls.Add(this.btnPostImportBrowse);
            this.Controls.Add(this.lblPostImport);
            this.Controls.Add(this.txtPostImport);
            this.Controls.Add(this.cmdPreview);
            this.Controls.Add(this.txtAcquireType);
            this.Controls.Add(this.txtTWAINSource);
            this.Controls.Add(this.txtKofaxChannel);
            this.Controls.Add(this.cmdSave);
            this.Controls.Add(this.lblTWAINSource);
            this.Controls.Add(this.cbTWAINSource);
            this.Controls.Add(this.btnAdvanced);
            this.Controls.Add(this.btnBrowse);
            this.Controls.Add(this.cbAcquireType);
            this.Controls.Add(this.lblBarcodes);
            this.Controls.Add(this.lblStorageFormat);
            this.Controls.Add(this.lblStreakRemoval);
            this.Controls.Add(this.lblLineRemoval);
            this.Controls.Add(this.lblEdgeEnhance);
            this.Controls.Add(this.lblDespeckle);
            this.Controls.Add(this.lblDeshade);
            this.Controls.Add(this.lblBBRemoval);
            this.Controls.Add(this.lblDeskew);
            this.Controls.Add(this.lblDeviceProperties);
            this.Controls.Add(this.btnStreakRemoval);
            this.Controls.Add(this.btnLineRemoval);
            this.Controls.Add(this.btnEdgeEnhance);
            this.Controls.Add(this.btnDespeckle);
            this.Controls.Add(this.btnDeshade);
            this.Controls.Add(this.btnBBRemoval);
            this.Controls.Add(this.btnDeskew);
            this.Controls.Add(this.btnBarcodes);
            this.Controls.Add(this.btnStorageFormat);
            this.Controls.Add(this.btnDeviceProperties);
            this.Controls.Add(this.cbKofaxChannel);
            this.Controls.Add(this.lblKofaxChannel);
            this.Controls.Add(this.lblSourceName);
            this.Controls.Add(this.txtName);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.cmdOK);
            this.Controls.Add(this.lblFileImport);
            this.Controls.Add(this.txtFileImport);
            this.Controls.Add(this.lblAcquireType);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmdbacScanSourceConfig";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Scan Source";
            this.Load += new System.EventHandler(this.frmdbacScanSourceConfig_Load);
            this.Shown += new System.EventHandler(this.frmdbacScanSourceConfig_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
