namespace DbLogin.CommonUtils
{
    using ZALBEREN.Globalization;

    /// <summary>
    /// Constant keys and localized messages
    /// </summary>
    public class Constants
    {
        /// <summary>
        /// User name
        /// </summary>
        public const string USERNAME = "UserName";
        /// <summary>
        /// Server name
        /// </summary>
        public const string SERVER_NAME = "ServerName";
        /// <summary>
        /// Server port
        /// </summary>
        public const string SERVER_PORT = "ServerPort";
        /// <summary>
        /// application name, the caption of its message boxes
        /// </summary>
        public const string ApplicationName = "DbLogin Admin Console";
        /// <summary>
        /// client ID and key the console gives the DbLogin server (Session.Connect)
        /// </summary>
        public const uint ClientMaxBufferSize = 1024;
        public const uint ServerMaxBufferSize = 512;
        /// <summary>
        /// dblogin admin console
        /// </summary>
        public string DBLOGIN_ADMIN_CONSOLE = MessageFactory.GetString("DBLOGIN_ADMIN_CONSOLE");
        /// <summary>
        /// title
        /// </summary>
        public string DBLOGIN_TITLE = MessageFactory.GetString("DBLOGIN_TITLE");
        /// <summary>
        /// field required
        /// </summary>
        public string FIELD_REQUIRED = MessageFactory.GetString("FIELD_REQUIRED");
        /// <summary>
        /// email format invalid
        /// </summary>
        public string EMAIL_FORMAT_INVALID = MessageFactory.GetString("EMAIL_FORMAT_INVALID");

        /// <summary>
        /// duplicate user
        /// </summary>
        public string DUPLICATE_USER = MessageFactory.GetString("DUPLICATE_USER");
        /// <summary>
        /// field invalid
        /// </summary>
        public string FIELD_INVALID = MessageFactory.GetString("FIELD_INVALID");

        /// <summary>
        /// password not match
        /// </summary>
        public string PASSWORD_NOTMATCH = MessageFactory.GetString("PASSWORD_NOTMATCH");
        /// <summary>
        /// load AD user failed
        /// </summary>
        public string LOAD_ADUSER_FAILED = MessageFactory.GetString("LOAD_ADUSER_FAILED");
        /// <summary>
        /// server connect failed
        /// </summary>
        public string SERVER_CONNECT_FAILED = MessageFactory.GetString("SERVER_CONNECT_FAILED");
        /// <summary>
        /// load user option error
        /// </summary>
        public string LOAD_USEROPTION_ERROR = MessageFactory.GetString("LOAD_USEROPTION_ERROR");
        /// <summary>
        /// error authenticating in dblogin window
        /// </summary>
        public string DBLOGIN_AUTHENTICATE = MessageFactory.GetString("DBLOGIN_AUTHENTICATE");
        /// <summary>
        /// filter data error
        /// </summary>
        public string FILTERDATA_ERROR = MessageFactory.GetString("FILTERDATA_ERROR");

        /// <summary>
        /// Loading error
        /// </summary>
        public string DATALOADING_ERROR = MessageFactory.GetString("DATALOADING_ERROR");
        /// <summary>
        /// save data error
        /// </summary>
        public string SAVEDATA_ERROR = MessageFactory.GetString("SAVEDATA_ERROR");

        /// <summary>
        /// import data error
        /// </summary>
        public string IMPORTDATA_ERROR = MessageFactory.GetString("IMPORTDATA_ERROR");

        /// <summary>
        /// NO item selected
        /// </summary>
        public string NO_ITEM_SELECTED = MessageFactory.GetString("NO_ITEM_SELECTED");

        /// <summary>
        /// time out connecting to server
        /// </summary>
        public string CANNOT_CONNECT_SERVER = MessageFactory.GetString("CANNOT_CONNECT_SERVER");

        /// <summary>
        /// Application has not configured environment yet
        /// </summary>
        public string NO_APP_ENV_CONFIGURED = MessageFactory.GetString("NO_APP_ENV_CONFIGURED");
       
        /// <summary>
        /// replace version
        /// </summary>
        public string REPLACE_VERSION_QUESTION = MessageFactory.GetString("REPLACE_VERSION_QUESTION");
       
        /// <summary>
        /// Save change
        /// </summary>
        public string SAVE_CHANGE_CONFIRM = MessageFactory.GetString("SAVE_CHANGE_CONFIRM");

        /// <summary>
        /// delete confirm
        /// </summary>
        public string DELETE_CONFIRM = MessageFactory.GetString("DELETE_CONFIRM");
        /// <summary>
        /// Data update error
        /// </summary>
        public string DATA_UPDATE_ERROR = MessageFactory.GetString("DATA_UPDATE_ERROR");
        /// <summary>
        /// New User
        /// </summary>
        public string NEW_USER = MessageFactory.GetString("NEW_USER");
        /// <summary>
        /// caption server
        /// </summary>
        public string STATUSBAR_SERVER = MessageFactory.GetString("STATUSBAR_SERVER");
        /// <summary>
        /// caption user
        /// </summary>
        public string STATUSBAR_USER = MessageFactory.GetString("STATUSBAR_USER");
        /// <summary>
        /// Max allocated message
        /// </summary>
        public string MAX_ALLOCATED_MESSAGE = MessageFactory.GetString("MAX_ALLOCATED_MESSAGE");

        /// <summary>
        /// future editing for 0 time time
        /// </summary>
        public string EDIT_0_INFORMATION = MessageFactory.GetString("EDIT_0_INFORMATION");   

        /// <summary>
        /// User duplicated
        /// </summary>
        public string USER_DUPLICATE = MessageFactory.GetString("USER_DUPLICATE"); 

        /// <summary>
        /// DbLogin user
        /// </summary>
        public string DBLOGIN_USER = MessageFactory.GetString("DBLOGIN_USER"); 
        
        /// <summary>
        /// AD user
        /// </summary>
        public string AD_USER = MessageFactory.GetString("AD_USER"); 

        /// <summary>
        /// all user have been configured
        /// </summary>
        public string ALL_USER_CONFIGURED = MessageFactory.GetString("ALL_USER_CONFIGURED"); 

        /// <summary>
        /// zero user have been configured
        /// </summary>
        public string ZERO_USER_CONFIGURED = MessageFactory.GetString("ZERO_USER_CONFIGURED"); 

        /// <summary>
        /// all user all apps have been configured
        /// </summary>
        public string ALL_USER_ALL_APPS_CONFIGURED_0 = MessageFactory.GetString("ALL_USER_ALL_APPS_CONFIGURED_0"); 

        /// <summary>
        /// param0 is configured in all environment param1
        /// </summary>
        public string PARAM0_APPNAME_CONFIGURED_IN_ALL_ENV_PARAM1 = MessageFactory.GetString("PARAM0_APPNAME_CONFIGURED_IN_ALL_ENV_PARAM1"); 

        /// <summary>
        /// cannot copy application param1 all environment
        /// </summary>
        public string CANNOT_COPY_APP_PARAM1_ALL_ENV = MessageFactory.GetString("CANNOT_COPY_APP_PARAM1_ALL_ENV");

        /// <summary>
        /// cannot copy application param1 any environment
        /// </summary>
        public string CANNOT_COPY_APP_PARAM1_ANY_ENV = MessageFactory.GetString("CANNOT_COPY_APP_PARAM1_ANY_ENV");

        /// <summary>
        /// you must select source environment and source application to copy
        /// </summary>
        public string COPY_APPLICATION_MESSAGE = MessageFactory.GetString("COPY_APPLICATION_MESSAGE");

        /// <summary>
        /// dblogin is not deleted
        /// </summary>
        public string DBLOGIN_NOT_DELETED = MessageFactory.GetString("DBLOGIN_NOT_DELETED");

        /// <summary>
        /// EDITING PARAM0 for PARAM1
        /// </summary>
        public string EDITING_PARAM0_PARAM1 = MessageFactory.GetString("EDITING_PARAM0_PARAM1");

        /// <summary>
        /// PARAM0 is select option
        /// </summary>
        public string PARAM0_SELECT_OPTION = MessageFactory.GetString("PARAM0_SELECT_OPTION");

        /// <summary>
        /// Edit multiple User
        /// </summary>
        public string EDIT_MULTIPLE_USER = MessageFactory.GetString("EDIT_MULTIPLE_USER");

        /// <summary>
        /// Multiple User
        /// </summary>
        public string MULTIPLE_USER = MessageFactory.GetString("MULTIPLE_USER");

        /// <summary>
        /// Different value
        /// </summary>
        public string DIFFER_VALUES = MessageFactory.GetString("DIFFER_VALUES");

        /// <summary>
        /// Environment existed
        /// </summary>
        public string ENVIRONMENT_EXISTED = MessageFactory.GetString("ENVIRONMENT_EXISTED");
        
        /// <summary>
        /// Please wait... Search AD is waiting....
        /// </summary>
        public string SEARCH_AD_WAITING= MessageFactory.GetString("SEARCH_AD_WAITING");

        /// <summary>
        /// User PARAM0 is not refreshed
        /// </summary>
        public string USER_PARAM0_REFRESH = MessageFactory.GetString("USER_PARAM0_REFRESH");

        /// <summary>
        /// User PARAM0 is deleted
        /// </summary>
        public string USER_PARAM0_DELETED = MessageFactory.GetString("USER_PARAM0_DELETED");
        /// <summary>
        /// delete data error
        /// </summary>
        public string DELETDATA_ERROR = MessageFactory.GetString("DELETDATA_ERROR");
        /// <summary>
        /// substitue message
        /// </summary>
        public string SUBSTITUTE_MESSAGE = MessageFactory.GetString("SUBSTITUTE_MESSAGE");
        
        /// <summary>
        /// Only execute one user at time
        /// </summary>
        public string ONLY_ONE_USER_ATTIME = MessageFactory.GetString("ONLY_ONE_USER_ATTIME");

        /// <summary>
        /// select one user from AD to Authenticate
        /// </summary>
        public string SELECT_FROM_EXTERNAL = MessageFactory.GetString("SELECT_FROM_EXTERNAL"); 

        /// <summary>
        /// select one more user to substitude
        /// </summary>
        public string SUBTITUTE_ANOTHER_USER = MessageFactory.GetString("SUBTITUTE_ANOTHER_USER"); 
        
        /// <summary>
        /// file not found
        /// </summary>
        public string FILE_NOT_FOUND = MessageFactory.GetString("FILE_NOT_FOUND");

        /// <summary>
        /// schema invalid
        /// </summary>
        public string SCHEMA_FILE_INVALID = MessageFactory.GetString("SCHEMA_FILE_INVALID");

        /// <summary>
        ///schema format is invalid, please choose another schema file.
        /// </summary>
        public string SCHEMA_FORMAT_INVALID = MessageFactory.GetString("SCHEMA_FORMAT_INVALID");

        /// <summary>
        /// item PARAM0 is already imported
        /// </summary>
        public string ITEM_PARAM0_ALREADY_IMPORTED = MessageFactory.GetString("ITEM_PARAM0_ALREADY_IMPORTED");

        /// <summary>
        /// Application is not impported to pool
        /// </summary>
        public string APP_IMPORT_TOPOOL = MessageFactory.GetString("APP_IMPORT_TOPOOL");

        /// <summary>
        /// Environment created message
        /// </summary>
        public string ENV_CREATED = MessageFactory.GetString("ENV_CREATED");

        /// <summary>
        /// Could not delete a last environment
        /// </summary>
        public string NOT_DELETE_LAST_ENV = MessageFactory.GetString("NOT_DELETE_LAST_ENV");

        /// <summary>
        /// Could not delete Env live
        /// </summary>
        public string NOT_DELETE_ENV_LIVE = MessageFactory.GetString("NOT_DELETE_ENV_LIVE");

        /// <summary>
        /// Env PARAM0 In use
        /// </summary>
        public string ENV_PARAM0_INUSE = MessageFactory.GetString("ENV_PARAM0_INUSE");

        /// <summary>
        /// Environment deleted
        /// </summary>
        public string ENV_DELETED = MessageFactory.GetString("ENV_DELETED");

        /// <summary>
        /// Environment copied
        /// </summary>
        public string ENV_COPIED = MessageFactory.GetString("ENV_COPIED");

        /// <summary>
        /// Env edited
        /// </summary>
        public string ENV_EDITED = MessageFactory.GetString("ENV_EDITED");
        
        /// <summary>
        /// copy data error
        /// </summary>
        public string COPYDATA_ERROR = MessageFactory.GetString("COPYDATA_ERROR");

        /// <summary>
        /// Field numeric required
        /// </summary>
        public string FIELDNUMERIC_REQUIRED = MessageFactory.GetString("FIELDNUMERIC_REQUIRED");
        /// <summary>
        /// appplication deleted
        /// </summary>
        public string APP_DELETED = MessageFactory.GetString("APP_DELETED");
        /// <summary>
        /// appplication PARAM0 updated
        /// </summary>
        public string APP_UPDATED = MessageFactory.GetString("APP_UPDATED");
        /// <summary>
        /// Application PARAM0 IN USE in AD and DbLogin
        /// </summary>
        public string APP_PARAM0_IN_USE = MessageFactory.GetString("APP_PARAM0_IN_USE");

        /// <summary>
        /// refresh user
        /// </summary>
        public string REFRESH_USER = MessageFactory.GetString("REFRESH_USER");

        /// <summary>
        /// User Caption
        /// </summary>
        public string USER_CAPTION = MessageFactory.GetString("USER_CAPTION");

        /// <summary>
        /// Token allocated
        /// </summary>
        public string TOKEN_ALLOCATED = MessageFactory.GetString("TOKEN_ALLOCATED");
           
        /// <summary>
        /// Search User AD Error
        /// </summary>
        public string SEARCH_USER_AD_ERROR = MessageFactory.GetString("SEARCH_USER_AD_ERROR");
        
        /// <summary>
        /// The application is added to environment
        /// </summary>
        public string APP_ADDED_TO_ENV = MessageFactory.GetString("APP_ADDED_TO_ENV");

        /// <summary>
        /// Select Version PARAM0 but PARAM1 has no version
        /// </summary>
        public string SELECT_ONE_VERSION_P0_P1 = MessageFactory.GetString("SELECT_ONE_VERSION_P0_P1");

        /// <summary>
        /// Select one version
        /// </summary>
        public string SELECT_ONE_VERSION = MessageFactory.GetString("SELECT_ONE_VERSION");


        /// <summary>
        /// No User has already Play this App!! Please try again later
        /// </summary>
        public string NO_USER_HAS_APP = MessageFactory.GetString("NO_USER_HAS_APP");
        
        /// <summary>
        /// Option caption
        /// </summary>
        public string OPTION_CAPTION = MessageFactory.GetString("OPTION_CAPTION");

        /// <summary>
        /// value caption
        /// </summary>
        public string VALUE_CAPTION = MessageFactory.GetString("VALUE_CAPTION");

        /// <summary>
        /// Unretain value 
        /// </summary>
        public string RETAIN_DIFFER_VALUES = MessageFactory.GetString("RETAIN_DIFFER_VALUES");
        /// <summary>
        /// Data Correcttion
        /// </summary>
        public string DATA_CORRECTION_MESSAGE = MessageFactory.GetString("DATA_CORRECTION_MESSAGE");
    }
}
