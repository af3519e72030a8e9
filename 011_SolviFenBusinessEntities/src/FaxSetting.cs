/*
 * Holds the user's fax options, each field mirroring the [section] and key named in its comment.
 * SolviFenConstants carries matching key names such as FAX_OPT_FAX_FROM and
 * GENERAL_MANUAL_ENABLE_FAX. Properties store values as given, with no range checks or conversion.
 * Two static fields, shared by every instance, say which FaxInitType file each kind of setting
 * belongs to.
 */
namespace SolviFen.BusinessEntities
{
    using SolviFen.BusinessEntities.Enum;

    public class FaxSetting
    {
        int _refreshRate;               //10....166744  //Refresh Rate
        string _imageEditor;            //[Editors].,[IMAGE_EDITOR]
        string _manualEnableFax;        //[GENERAL].,[ManualEnableFax]
        string _manualEnableArchive;    //[GENERAL].,[ManualEnableArchive]
        string _defaultCover;           //[FAX_OPT].,[default_Cover]
        string _defaultModem;           //[FAX_OPT].,[default_modem]
        /// <summary>
        /// Belongs to the [DBCLIENT] section, separate from GENERAL_USERNAME under [general] in
        /// SolviFenConstants.
        /// </summary>
        string _userName;               //[DBCLIENT].,[user]
        string _clientPath;             //[DBCLIENT].,[path]
        int _clientNode;                //[DBCLIENT].,[node]
        bool _pdrvRaiseAdmin;           //[GENERAL].,[PDRV_Raise_Admin]
        string _faxFrom;                //[fax_opt].,[fax_from]
        string _faxPhone;               //[fax_opt].,[fax_phone]
        /// <summary>
        /// Resolution and priority are ints here but strings on Fax (Resolution, Priority), so
        /// copying them onto a Fax needs a conversion chosen by the caller.
        /// </summary>
        int _faxResolution;             //[fax_opt].,[fax_resolution]
        int _faxPriority;               //[fax_opt].,[fax_priority]
        bool _faxCopy;                  //[fax_opt].,[fax_copy]
        int _faxMail;                   //[fax_opt].,[fax_mail]
        int _serverMail;                //[fax_opt].,[server_mail]
        

        /// <summary>
        /// Public, static and mutable, so a change is seen by every FaxSetting user. Starts as 1
        /// (FAX_INI_SOLVIFEN) and is stored as int, so it needs a cast back to FaxInitType.
        /// </summary>
        public static int FaxIniType = (int)FaxInitType.FAX_INI_SOLVIFEN;
        /// <summary>
        /// Starts as 3 (FAX_INI_DBMODEM), kept apart from FaxIniType so modem settings can name a
        /// different FaxInitType.
        /// </summary>
        public static int ModemIniType = (int)FaxInitType.FAX_INI_DBMODEM;

        /// <summary>
        /// Leaves every field at its default: strings null, ints 0, bools false, so unset options
        /// read as null or 0.
        /// </summary>
        public FaxSetting()
        {
            
        }

        /// <summary>
        /// Auto-properties with no backing field, unlike the rest; both start null.
        /// </summary>
        public string LastFaxedCover { get; set; }  //[FAX_OPT].,[last_faxed_cover]
        public string LastFaxedModem { get; set; }  //[FAX_OPT].,[last_faxed_modem]

        #region Properties

        public string ImageEditor
        {
            get { return _imageEditor; }
            set { _imageEditor = value; }
        }

        /// <summary>
        /// Held as text, unlike the bool SolviFenConstants.GlobalManualEnableFax, so converting
        /// between the two is left to the caller.
        /// </summary>
        public string ManualEnableFax
        {
            get { return _manualEnableFax; }
            set { _manualEnableFax = value; }
        }

        public string ManualEnableArchive
        {
            get { return _manualEnableArchive; }
            set { _manualEnableArchive = value; }
        }

        public string DefaultCover
        {
            get { return _defaultCover; }
            set { _defaultCover = value; }
        }

        public string DefaultModem
        {
            get { return _defaultModem; }
            set { _defaultModem = value; }
        }

        public string UserName
        {
            get { return _userName; }
            set { _userName = value; }
        }

        public string ClientPath
        {
            get { return _clientPath; }
            set { _clientPath = value; }
        }

        public int ClientNode
        {
            get { return _clientNode; }
            set { _clientNode = value; }
        }

        /// <summary>
        /// Stores any int; no clamping to the range in the field comment happens here.
        /// </summary>
        public int RefreshRate
        {
            get { return _refreshRate; }
            set { _refreshRate = value; }
        }

        public bool PdrvRaiseAdmin
        {
            get { return _pdrvRaiseAdmin; }
            set { _pdrvRaiseAdmin = value; }
        }

        public bool FaxCopy
        {
            get { return _faxCopy; }
            set { _faxCopy = value; }
        }

        public string FaxFrom
        {
            get { return _faxFrom; }
            set { _faxFrom = value; }
        }

        public string FaxPhone
        {
            get { return _faxPhone; }
            set { _faxPhone = value; }
        }

        public int FaxResolution
        {
            get { return _faxResolution; }
            set { _faxResolution = value; }
        }

        public int FaxPriority
        {
            get { return _faxPriority; }
            set { _faxPriority = value; }
        }

        public int FaxMail
        {
            get { return _faxMail; }
            set { _faxMail = value; }
        }

        public int ServerMail
        {
            get { return _serverMail; }
            set { _serverMail = value; }
        }

        #endregion
    }
}
