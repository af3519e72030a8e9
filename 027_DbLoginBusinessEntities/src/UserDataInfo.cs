/*
 * A user record with a selection flag and an environment list. The default constructor starts the
 * list empty. The copy constructor takes the identity, name and email fields but starts a new,
 * empty list, so no environments are shared.
 */
using System.Text;

namespace DbLogin.BusinessEntities
{
    public class UserDataInfo :UserInfo
    {
        /// <summary>
        /// Maps each byte to the char with the same code, so 65 becomes 'A' and bytes 0–255 map to
        /// U+0000–U+00FF.
        /// </summary>
        static string ByteArrayToString(byte[] characters)
        {
            StringBuilder builder = new StringBuilder();
            
            for (int i = 0; i < characters.Length; i++)
            {
                builder.Append((char)(characters[i]));                
            }
            
            return builder.ToString();           
        }

        public UserDataInfo()
        {
            Environments = new EnvironmentInfoList();
        }

        public bool IsSelected { get; set; }

        public UserDataInfo(UserDataInfo obj)
        {
            UserName = obj.UserName;
            UID = obj.UID;
            
            Email = obj.Email;
            SurName = obj.SurName;
            ForeName = obj.ForeName;
            Environments = new EnvironmentInfoList();
        }

        public EnvironmentInfoList Environments { get; set; }

    }
}
