' Declares plain data shapes and numeric code sets, with no behaviour of their own. They cover a
' record linking a field in one document to a field in another, field type codes, bit flags for
' fields and for documents, and sequential-layout records for log entries, their file header and
' named sized entries. The largest part is one enum of request identifiers, grouped into numeric
' ranges, plus a record describing an access-level group. The StructLayout attributes from the
' interop import fix the field order of the entry and header records whenever they are marshalled.
Imports System.Runtime.InteropServices
Imports Microsoft.SqlServer
Imports Microsoft.SqlServer.Management.Smo
''' <summary>
''' Identifies the source and destination by a document string plus a field number. desc is free
''' text carried with the pair.
''' </summary>
Public Structure DBALink
    Dim srcDoc As String
    Dim srcField As Integer
    Dim destDoc As String
    Dim destField As Integer
    Dim desc As String
End Structure

''' <summary>
''' Only FT_UNKNOWN has an explicit value; each later member takes the previous value plus one. So
''' FT_INTEGER is 1, FT_STRING is 9 and FT_UTF8 is 15. Inserting a member in the middle shifts every
''' value after it, which breaks any stored or exchanged number.
''' </summary>
Enum DBA_FT As Integer
    FT_UNKNOWN = 0
    FT_INTEGER
    FT_INT32
    FT_INT16
    FT_INT8
    FT_BYTE
    FT_WORD
    FT_DWORD
    FT_FLOATING_POINT
    FT_STRING
    FT_DATE
    FT_TIME
    FT_BLOB
    FT_CURRENCY
    FT_ASCII
    FT_UTF8
End Enum

''' <summary>
''' Each member is a distinct single bit, so values combine with Or and are tested with And. For
''' example, FF_HIDDEN Or FF_REQUIRED gives &amp;H6. Without a Flags attribute, ToString on such a
''' combination prints the number, not the names.
''' </summary>
Enum DBA_FieldFlags As Integer
    FF_SYSTEM = &H1
    FF_HIDDEN = &H2
    FF_REQUIRED = &H4
    FF_USE_MINMAX = &H8
    FF_RATING_1 = &H10
    FF_RATING_2 = &H20
    FF_RATING_3 = &H40
    FF_RATING_4 = &H80
End Enum

''' <summary>
''' Document flags use the same single-bit scheme as field flags, but HIDDEN is &amp;H1 and SYSTEM
''' is &amp;H2, the reverse of FF_SYSTEM and FF_HIDDEN. A value from one enum must not be cast to
''' the other.
''' </summary>
Enum DBA_DF As Integer
    HIDDEN = &H1
    SYSTEM = &H2
    VERIFY = &H4
    NO_DBFORM_ON_ADD = &H8
    AUDIT_ADD = &H10
    AUDIT_DELETE = &H20
    AUDIT_UPDATE = &H40
End Enum

''' <summary>
''' With sequential layout, the fields are marshalled in declaration order, so reordering or
''' inserting a field changes the native layout.
''' </summary>
<StructLayout(LayoutKind.Sequential)> _
Public Structure EEntry
    Dim id As Integer
    Dim type As Integer
    Dim sysErr As Integer
    Dim ETime As Date
    Dim user As String
    Dim ip As Integer
    Dim port As Integer
    Dim linkID As Integer
    Dim linkFile As Integer
    Dim BLOB As Integer
    Dim msg As String
    Dim msgID As Integer
    ''' <summary>
    ''' When marshalled with default settings, a Boolean field becomes a four-byte BOOL, not a
    ''' single byte.
    ''' </summary>
    Dim msgEnd As Boolean
    Dim timeTaken As Integer
End Structure

' Header for ERR/ERO files
' Applies to both in-memory and file format
<StructLayout(LayoutKind.Sequential)> _
Public Structure EHeader
    Dim version As Integer
    Dim type As Integer
    Dim fileID As Integer
    Dim maxSlots As Integer
    Dim nextPos As Integer
    Dim nextID As Integer
    ''' <summary>
    ''' byteSwap is marshalled like msgEnd, as a four-byte BOOL by default, which counts toward the
    ''' header size.
    ''' </summary>
    Dim byteSwap As Boolean
End Structure

''' <summary>
''' Holds a name, an integer size and a date kept as text rather than a Date, so any date parsing or
''' comparison is left to the code that reads it.
''' </summary>
<StructLayout(LayoutKind.Sequential)> _
Public Structure IEEntry
    Dim name As String
    Dim size As Integer
    Dim fdate As String
End Structure
''' <summary>
''' Every member has an explicit hexadecimal value, and the underlying type defaults to Integer. The
''' values fall into blocks: TAGS from &amp;HBB8, BLOB from &amp;HFA0, XFORM from &amp;H1388, AUTH
''' from &amp;H1F40 and L from &amp;H1964. Within a block, each member is one more than the one
''' before. VB accepts duplicate values, so a new member needs a value not used elsewhere.
''' </summary>
Enum DBA_ID
    DbCS_A_TAGS_NUM_DOCUMENT_TYPES = &HBB8
    DbCS_A_TAGS_GET_DOCUMENT_N = &HBB9
    DbCS_A_TAGS_CREATE_SEARCH = &HBBA
    DbCS_A_TAGS_END_SEARCH = &HBBB
    DbCS_A_TAGS_NUM_SEARCH_ROWS = &HBBC
    DbCS_A_TAGS_GET_SEARCH_ROWS = &HBBD
    DbCS_A_TAGS_ADD_DOCUMENT = &HBBE
    DbCS_A_TAGS_FIND_TABLE_NO = &HBBF
    DbCS_A_TAGS_UPDATE_ACCESS_LEVELS = &HBC0
    DbCS_A_TAGS_UNLOCK_ACCESS_LEVELS = &HBC1
    DbCS_A_TAGS_OPEN_ACCESS_LEVELS = &HBC2
    DbCS_A_TAGS_GET_DOCUMENT_POSITION = &HBC3
    DbCS_A_TAGS_UPDATE_USER_TABLE = &HBC4
    DbCS_A_TAGS_UNLOCK_USER_TABLE = &HBC5
    DbCS_A_TAGS_OPEN_USER_TABLE = &HBC6
    DbCS_A_TAGS_GET_DOC_PERMS = &HBC7
    DbCS_A_TAGS_KICK_USERS = &HBC8
    DbCS_A_TAGS_LOCK_DOCUMENT = &HBC9
    DbCS_A_TAGS_UNLOCK_DOCUMENT = &HBCA
    DbCS_A_TAGS_IS_DOCUMENT_LOCKED = &HBCB
    DbCS_A_TAGS_CREATE_DOCUMENT = &HBCC
    DbCS_A_TAGS_EMPTY_DOCUMENT = &HBCD
    DbCS_A_TAGS_IS_DOCUMENT_EMPTY = &HBCE
    DbCS_A_TAGS_DELETE_DOCUMENT = &HBCF
    DbCS_A_TAGS_SET_DOC_DISPLAY_NAME = &HBD0
    DbCS_A_TAGS_SET_FIELD_DISPLAY_NAME = &HBD1
    DbCS_A_TAGS_UPDATE_DOCUMENT = &HBD2
    DbCS_A_TAGS_LOCK_ARCHIVE = &HBD3
    DbCS_A_TAGS_UNLOCK_ARCHIVE = &HBD4
    DbCS_A_TAGS_INITIALISE_ARCHIVE = &HBD5
    DbCS_A_TAGS_SET_DOCUMENT_FLAGS = &HBD6
    DbCS_A_TAGS_SET_FIELD_FLAGS = &HBD7
    DbCS_A_TAGS_CREATE_LINK = &HBD8
    DbCS_A_TAGS_DELETE_LINK = &HBD9
    DbCS_A_TAGS_GET_NUM_LINKS = &HBDA
    DbCS_A_TAGS_GET_LINK = &HBDB
    DbCS_A_TAGS_LOOKUP = &HBDC
    DbCS_A_TAGS_DELETE_ROW = &HBDD
    DbCS_A_TAGS_MODIFY_ROW = &HBDE
    DbCS_A_TAGS_DELETE_SEARCH_ROW = &HBDF
    DbCS_A_TAGS_IMPORT_DOCUMENT_CSV = &HBE0
    DbCS_A_TAGS_EXPORT_DOCUMENT_CSV = &HBE1
    DbCS_A_TAGS_ADD_ANNOTATION = &HBE2
    DbCS_A_TAGS_FIND_ANNOTATIONS = &HBE3
    DbCS_A_TAGS_PUT_TO_IE = &HBE4
    DbCS_A_TAGS_GET_FROM_IE = &HBE5
    DbCS_A_TAGS_LIST_IE = &HBE6
    DbCS_A_TAGS_DELETE_IE = &HBE7
    DbCS_A_TAGS_GET_LOG = &HBE8
    DbCS_A_TAGS_GET_DOC_PROPERTIES = &HBE9
    DbCS_A_TAGS_GET_DOC_EXTENSIONS = &HBEA
    DbCS_A_TAGS_UPDATE_DOCUMENT_EX = &HBEB
    DbCS_A_TAGS_VALIDATE = &HBEC
    DbCS_A_TAGS_GET_DOC_EXTENSION_N = &HBED
    DbCS_A_TAGS_SET_FIELD_COMMENT = &HBEE
    DbCS_A_TAGS_CREATE_HIVE = &HBEF
    DbCS_A_TAGS_FREE_HIVE = &HBF0
    DbCS_A_TAGS_ADD_SEARCH_TO_HIVE = &HBF1
    DbCS_A_TAGS_GET_HIVE_DETAILS = &HBF2
    DbCS_A_TAGS_PERFORM_HIVE = &HBF3
    DbCS_A_TAGS_PERFORM_HIVE_TO = &HBF4
    DbCS_A_TAGS_FAST_ADD_DOCUMENT = &HBF5
    DbCS_A_TAGS_UNIVERSAL_ADD_DOCUMENT = &HBF6
    DbCS_A_TAGS_CREATE_FTS_SEARCH = &HBF7
    DbCS_A_TAGS_CREATE_UPDATE_SEARCH = &HBF8
    DbCS_A_TAGS_CREATE_SEARCH2 = &HBF9
    DbCS_A_TAGS_CREATE_COMPACT_SEARCH = &HBFA
    DbCS_A_TAGS_CREATE_COMPACT_SEARCH2 = &HBFB
    DbCS_A_TAGS_UPDATE_FTS = &HBFC
    DbCS_A_TAGS_CREATE_COMPOUND_SEARCH = &HBFD
    DbCS_A_TAGS_FIX_UNINDEXED_FTS = &HBFE
    DbCS_A_TAGS_BUILD_MISSING_FTS = &HBFF
    DbCS_A_TAGS_GET_FTS_FILE = &HC00
    DbCS_A_TAGS_BUILD_FTS_WC_FILE = &HC01
    DbCS_A_TAGS_DEFRAG_FTS_CHAIN = &HC02
    DbCS_A_TAGS_ADD_FTS_WORD = &HC03
    DbCS_A_TAGS_DELETE_FTS_WORD = &HC04
    DbCS_A_TAGS_UPDATE_PASSWORD = &HC05
    DbCS_A_TAGS_FE_LOG_MESSAGE = &HC06
    DbCS_A_TAGS_FE_GET_ENTRIES = &HC07
    DbCS_A_TAGS_FE_GET_MESSAGES = &HC08
    DbCS_A_TAGS_FE_PROCESS_ENTRY = &HC09
    DbCS_A_TAGS_FE_GET_FEUID_TAGS = &HC0A
    DbCS_A_TAGS_FE_LOCK_ENTRY = &HC0B
    DbCS_A_TAGS_FE_UNLOCK_ENTRY = &HC0C
    DbCS_A_TAGS_FE_DELETE_ENTRY = &HC0D
    DbCS_A_TAGS_FE_DELETE_MESSAGES = &HC0E
    DbCS_A_TAGS_FE_TABLE_STATS = &HC0F
    DbCS_A_TAGS_FE_COMPACT_TABLE = &HC10
    DbCS_A_TAGS_HAS_SERVER_DEF = &HC11
    DbCS_A_TAGS_LOG_AUDIT_MSG = &HC12
    DbCS_A_TAGS_WHO_AM_I = &HC13
    DbCS_A_TAGS_REORDER_DOCUMENTS = &HC14

    ''' <summary>
    ''' The BLOB block starts a new base of &amp;HFA0, leaving a wide gap after the last TAGS value,
    ''' &amp;HC14.
    ''' </summary>
    DbCS_A_BLOB_ADD_BLOB = &HFA0
    DbCS_A_BLOB_GET_BLOB = &HFA1
    DbCS_A_BLOB_GET_PAGE = &HFA2
    DbCS_A_BLOB_CONVERT = &HFA3
    DbCS_A_BLOB_FAX = &HFA4
    DbCS_A_BLOB_EMAIL = &HFA5
    DbCS_A_BLOB_CREATE_CONTAINER = &HFA6
    DbCS_A_BLOB_UNPACK_DL_CONTAINER = &HFA7
    DbCS_A_BLOB_GET_TYPE = &HFA8
    DbCS_A_BLOB_GET_CONTAINER_ENTRY_HANDLE = &HFA9
    DbCS_A_BLOB_GET_CONTAINER_ENTRY = &HFAA
    DbCS_A_BLOB_GET_CONTAINER_ENTRY_COUNT = &HFAB
    DbCS_A_BLOB_GET_CONVERTED_PAGE = &HFAC
    DbCS_A_BLOB_ADV_FAX = &HFAD
    DbCS_A_BLOB_REQUEST_SLOT = &HFAE
    DbCS_A_BLOB_UPDATE_SLOT = &HFAF
    DbCS_A_BLOB_MULTIPLE_EMAIL = &HFB0
    DbCS_A_BLOB_MULTIPLE_FAX = &HFB1
    DbCS_A_BLOB_ADD_MIME_TYPE = &HFB2
    DbCS_A_BLOB_HIDE_MIME_TYPE = &HFB3
    DbCS_A_BLOB_GET_TYPE_FROM_NAME = &HFB4
    DbCS_A_BLOB_GET_MIME_ARRAY = &HFB5
    DbCS_A_BLOB_UPDATE_MIME_TYPE = &HFB6

    ''' <summary>
    ''' The XFORM block has only two consecutive values from &amp;H1388.
    ''' </summary>
    DbCS_A_XFORM_TRANSFORM = &H1388
    DbCS_A_XFORM_GET_CONVERTED_PAGE = &H1389

    ''' <summary>
    ''' The AUTH block is declared before the L block but has higher values, so the declaration
    ''' order here does not follow numeric order.
    ''' </summary>
    DbCS_AUTH_ADD_ENTRY = &H1F40
    DbCS_AUTH_GET_CURRENT_AUTHS = &H1F41
    DbCS_AUTH_SET_ENTRY_STATE = &H1F42
    DbCS_AUTH_PURGE_ENTRIES = &H1F43
    DbCS_AUTH_REMINDER_ENTRY = &H1F44
    DbCS_AUTH_SET_DEADLINE = &H1F45
    DbCS_AUTH_READ_STATEMAP = &H1F46
    DbCS_AUTH_WRITE_STATEMAP = &H1F47
    DbCS_AUTH_GET_ENTRY_HISTORY = &H1F48
    DbCS_AUTH_STORE_EMAIL = &H1F49
    DbCS_AUTH_GET_HISTORY_DATED = &H1F4A
    DbCS_AUTH_SET_ENTRY_ROUTE = &H1F4B
    DbCS_AUTH_EXPORT_ROUTES = &H1F4C
    DbCS_AUTH_IMPORT_ROUTES = &H1F4D
    DbCS_AUTH_DELETE_ENTRY = &H1F4E
    DbCS_AUTH_SET_ENTRY_STATE_V = &H1F4F
    DbCS_AUTH_INITIALISE = &H1F50
    DbCS_AUTH_GET_USERLIST = &H1F51
    DbCS_AUTH_ADD_USER = &H1F52
    DbCS_AUTH_DELETE_USER = &H1F53
    DbCS_AUTH_UPDATE_USER = &H1F54
    DbCS_AUTH_IS_ADMINISTRATOR = &H1F55
    DbCS_AUTH_SET_USER_DATA = &H1F56
    DbCS_AUTH_SET_COMMENT = &H1F57
    DbCS_AUTH_EMAIL_ADMIN = &H1F58
    DbCS_AUTH_CLEAR_COMPLETED = &H1F59
    DbCS_AUTH_GET_LOG = &H1F5A
    DbCS_AUTH_GET_RECENT_LOG = &H1F5B
    DbCS_AUTH_GET_HOMEDIR_FILE = &H1F5C
    DbCS_AUTH_PUT_HOMEDIR_FILE = &H1F5D
    DbCS_AUTH_GET_SERVER_INFO = &H1F5E
    DbCS_AUTH_LOG_MESSAGE = &H1F5F
    DbCS_AUTH_GET_RULES_FILE = &H1F60
    DbCS_AUTH_PUT_RULES_FILE = &H1F61
    DbCS_AUTH_SET_PASSWORD = &H1F62
    DbCS_AUTH_SET_OTHER = &H1F63
    DbCS_AUTH_SET_USER_OTHER_DATA = &H1F64
    DbCS_AUTH_GET_RULES_FILE_TIME = &H1F65
    DbCS_AUTH_GET_COMPRESSED_CURRENT_AUTHS = &H1F66
    DbCS_AUTH_GET_COMPRESSED_RULES_FILE = &H1F67
    DbCS_AUTH_IS_ROUTE_ON_SERVER = &H1F68
    DbCS_AUTH_GET_CURRENT_USER_LEVEL = &H1F69
    DbCS_AUTH_GET_DEFAULT_USER_DATA_NAMES = &H1F6A
    DbCS_AUTH_GET_USER_PREFS = &H1F6B
    DbCS_AUTH_SET_USER_PREFS = &H1F6C
    DbCS_AUTH_GET_UPC_DATA = &H1F6D
    DbCS_AUTH_SET_MIN_USER_LOGON_LEVEL = &H1F6E
    DbCS_AUTH_SET_ALL_USER_DATA = &H1F6F
    DbCS_AUTH_SET_GRID_DATA = &H1F70
    DbCS_AUTH_GET_GRID_DATA = &H1F71
    DbCS_AUTH_WIN_LOGON = &H1F72
    DbCS_AUTH_GET_ARCHIVE_LOGON_DETAILS = &H1F73
    DbCS_AUTH_ACTION_VALIDATE_UD = &H1F74
    DbCS_AUTH_GET_CONFIG_DATA = &H1F75
    DbCS_AUTH_GET_LOGO = &H1F76
    DbCS_AUTH_GET_COMBO_LOOKUP = &H1F77
    DbCS_AUTH_GET_PW_SECURITY_LEVEL = &H1F78
    DbCS_AUTH_INC_GREEN_VALUES = &H1F79
    DbCS_AUTH_UPDATE_SEARCH_DATA = &H1F7A

    ''' <summary>
    ''' The user-count and user-item requests run from &amp;H1964 to &amp;H196A, and the L block
    ''' then jumps to &amp;H19C8 for settings and permissions.
    ''' </summary>
    DbCS_L_GET_USER_COUNT = &H1964
    DbCS_L_GET_USER_N = &H1965
    DbCS_L_GET_ALL_USERS = &H1966
    DbCS_L_GET_NAMED_USER = &H1967
    DbCS_L_ADD_USER = &H1968
    DbCS_L_UPDATE_USER = &H1969
    DbCS_L_DELETE_USER = &H196A
    DbCS_L_GET_APP_SETTINGS = &H19C8
    DbCS_L_GET_APP_PERMS = &H19C9
    DbCS_L_GET_SETTING = &H19CA
    DbCS_L_GET_PERM = &H19CB
    DbCS_L_SET_SETTING = &H19CC
    DbCS_L_SET_PERM = &H19CD
    DbCS_L_GET_NODE_ID = &H19CE
    DbCS_L_GET_GROUP_COUNT = &H19CF
    DbCS_L_GET_GROUP_N = &H19D0
    DbCS_L_GET_ALL_GROUPS = &H19D1
    DbCS_L_GET_NAMED_GROUP = &H19D2
    DbCS_L_ADD_GROUP = &H19D3
    DbCS_L_UPDATE_GROUP = &H19D4
    DbCS_L_DELETE_GROUP = &H19D5
    DbCS_L_GET_ENV_LIST = &H19D6
    DbCS_L_ADD_ENV = &H19D7
    DbCS_L_ADD_APP = &H19D8
    DbCS_L_GET_APP = &H19D9
    DbCS_L_GET_APP_NAMES_FOR_ENV = &H19DA
    DbCS_L_SET_PARAM_VALUE_FROM_STRING = &H19DB
    DbCS_L_GET_PARAM_NODE = &H19DC
    DbCS_L_DELETE_SETTING = &H19DD
    DbCS_L_GET_PARAM_TREE = &H19DE
    DbCS_L_DELETE_APP = &H19DF
    DbCS_L_DELETE_ENV = &H19E0
    DbCS_L_SET_CUR_USER_FIELD = &H19E1
    DbCS_L_GET_CUR_USER_FIELD = &H19E2
    DbCS_L_GET_SERVER_INFO = &H19E3
    DbCS_L_GET_SERVER_VER = &H19E4
    DbCS_L_GET_CUR_USER_DETAILS = &H19E5
    DbCS_L_SET_CUR_USER_PASSWORD = &H19E6

    ''' <summary>
    ''' Continues straight on from &amp;H19E6 without a gap; the blank lines only group the entries
    ''' visually.
    ''' </summary>
    DbCS_L_INC_GREEN_VALUE = &H19E7
    DbCS_L_SET_GREEN_VALUE = &H19E8
    DbCS_L_GET_GREEN_DATA = &H19E9
    DbCS_L_INIT_GREEN_DATA = &H19EA
    DbCS_L_RESET_GREEN_ADHOC = &H19EB
    DbCS_L_GET_USERNAME_FROM_SIDSTR = &H19EC
    DbCS_L_GET_USER_APP_XML = &H19ED
    DbCS_L_GET_USER_APP_SETTING = &H19EE
    DbCS_L_SET_USER_APP_XML = &H19EF
    DbCS_L_ADD_USER_ENV = &H19F0
    DbCS_L_DELETE_USER_ENV = &H19F1

    ''' <summary>
    ''' These values run on from &amp;H19F1 through &amp;H1A18 without gaps.
    ''' </summary>
    DbCS_L_SET_APP_SCHEMA = &H19F2
    DbCS_L_GET_APP_SCHEMA = &H19F3
    DbCS_L_GET_SCHEMA_LIST = &H19F4
    DbCS_L_GET_MASTER_ENV_XML = &H19F5
    DbCS_L_GET_APP_XML = &H19F6
    DbCS_L_SET_APP_XML = &H19F7
    DbCS_L_GET_USERS_XML = &H19F8
    DbCS_L_GET_USER_XML = &H19F9
    DbCS_L_SET_USER_DETAILS = &H19FA
    DbCS_L_SET_USER_OPTIONS = &H19FB
    DbCS_L_SET_USER_XML = &H19FC
    DbCS_L_IMPORT_APP_SCHEMA = &H19FD
    DbCS_L_SET_USER_PASSWORD = &H19FE
    DbCS_L_SET_USERS_XML = &H19FF
    DbCS_L_GET_ENV_DESC = &H1A00
    DbCS_L_SET_ENV_DESC = &H1A01
    DbCS_L_GET_CAL_XML = &H1A02
    DbCS_L_SET_USER_CAL_COUNT = &H1A03
    DbCS_L_GET_APP_USERS_XML = &H1A04
    DbCS_L_SET_USER_APP_SETTING = &H1A05
    DbCS_L_LOGOFF_OTHER = &H1A06
    DbCS_L_GET_PW_RULES = &H1A07
    DbCS_L_SET_USER_APP_BRANCH_XML = &H1A08
    DbCS_L_SET_PW_RULES = &H1A09
    DbCS_L_GET_CU_DEFAULT_ENV = &H1A0A
    DbCS_L_SET_CU_DEFAULT_ENV = &H1A0B
    DbCS_L_GET_CU_DEFAULT_LANG = &H1A0C
    DbCS_L_SET_CU_DEFAULT_LANG = &H1A0D
    DbCS_L_GET_CU_FIELD_EX = &H1A0E
    DbCS_L_GET_SID_ENV = &H1A0F
    DbCS_L_GET_CUR_ENV = &H1A10
    DbCS_L_SET_CUR_ENV = &H1A11
    DbCS_L_SET_CU_APP_BRANCH_XML = &H1A12
    DbCS_L_GET_APP_SERVER_LIST_XML = &H1A13
    DbCS_L_SET_APP_SERVER_LIST_XML = &H1A14
    DbCS_L_GET_LUS_XML = &H1A15
    DbCS_L_REBUILD_LUS_TOKENS = &H1A16
    DbCS_L_CLEAR_OLD_CONNECTIONS = &H1A17
    DbCS_L_KICK_USERS = &H1A18
End Enum

''' <summary>
''' Describes one access-level group: an administrator flag, the document numbers the group covers,
''' a description and the index it held before sorting.
''' </summary>
Public Structure accessLevelStruct
    Dim administrator As Boolean
    ' Is this an administrator group?
    Dim documents() As Integer 'Array of document numbers
    Dim description As String
    ' Group description
    Dim oldIndex As Integer
    ' Original index before sort
    ' (on update to get back to original number for editing rules correctly)


End Structure
