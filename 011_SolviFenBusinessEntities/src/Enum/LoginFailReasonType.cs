/*
 * Login failure reasons with implicit values 0 to 7. None is 0, the default value.
 */
namespace SolviFen.BusinessEntities.Enum
{
    public enum LoginFailReasonType
    {
        None, 
        Invalid_UserName, 
        Max_Users_LoggedOn, 
        No_Logon_List,
        No_User_Data, 
        Invalid_Access_Level, 
        Invalid_Args, 
        Comms_Error
    }
}
