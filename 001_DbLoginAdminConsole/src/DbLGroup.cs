using System.Collections.Generic;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// A named group of users, as an item value in MainForm's groups list.
    /// </summary>
    public class DbLGroup
    {
        public string name;
        public List<string> userList = new List<string>();
    }
}
