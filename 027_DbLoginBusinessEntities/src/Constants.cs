/*
 * Shared enumerations for action modes, error codes and parameter types, plus two plain value
 * structs.
 */
namespace DbLogin.BusinessEntities
{
    /// <summary>
    /// Add and Create share ADD's value (0), and Edit and Modify share EDIT's (1), so all three
    /// spellings of each compare equal and match the same switch case.
    /// </summary>
    public enum ActionMode
    {
        ADD,
        EDIT,
        Add = ADD,
        Edit = EDIT,
        Create = ADD,
        Modify = EDIT,
    }

    public enum ErrorCode 
    {
	   
	/// <summary>
	/// ERR_OK is 0 and each following member is one higher, so the codes depend on declaration
	/// order; inserting a member shifts every later value.
	/// </summary>
	ERR_OK,
    ERR_NO_MEM,
    ERR_INVALID_PARAM,
    ERR_INVALID_VERSION,
    ERR_COMM_FAILURE,
    ERR_TIMESTAMP_FINE,
    ERR_USER_NOT_FOUND,
    ERR_ALREADY_EXISTS,
    ERR_MISMATCHED_UID,
    ERR_CANNOT_RESOLVE_HOST,
    ERR_CANNOT_OPEN_SOCKET,
    ERR_CANNOT_CONNECT,
    ERR_NOT_CONNECTED,
    ERR_BUF_TO_SMALL,
    ERR_CANNOT_OPEN_FILE,
    ERR_WRITING_FILE,
    ERR_GROUP_NOT_FOUND,
    ERR_ENV_NOT_FOUND,
    ERR_APP_NOT_FOUND,
    ERR_PARAM_NOT_FOUND,
    ERR_INVALID_XML,
    ERR_FILE_NOT_FOUND,
    ERR_CANNOT_CONVERT_PARAM,
    ERR_NODE_NOT_A_PARAM,
    ERR_PERM_NOT_FOUND,
    ERR_NODE_NOT_A_PERM,
    ERR_SYSTEM_USER,
    ERR_RESEND_CREDENTIALS,
    ERR_AUTH_UNSUPPORTED,
    ERR_NOT_LOGGED_ON,
    ERR_UNKNOWN_AUTH_TYPE,
    ERR_TOKEN_TOO_BIG,
    ERR_AUTH_FAILED,
    ERR_CANNOT_GET_USERNAME,
    ERR_MAX_CONNECTIONS 
    }

    public enum ParamType
    {
    PT_STRING,
    PT_FIXED_STRING,
    PT_INTEGER,
    PT_DWORD,
    PT_FLOAT,
    PT_DATE,
    PT_TIME,
    PT_DATE_TIME,
    PT_COMPLEX,
    PT_UNKNOWN
    }
    /// <summary>
    /// Holds a NodeStruct by value, so copying a GroupStruct also copies its node fields.
    /// </summary>
    public struct GroupStruct
    {
        public NodeStruct node;
        public string groupName;
        public int userCount;
        public int maxUserCount;
        public uint userList;
    }
    public struct NodeStruct 
    {
        public uint uid;
        public uint nodeType ;
        public uint lastUpdate;
        public uint flags;
        public uint permissions;
    };


}
