/*
 * Provides shared helpers for the admin console's forms. It opens the single static server
 * connection, with session and server info kept in static fields for reuse. It also has selection
 * and binding helpers for Infragistics grids, list views and combo editors, regex checks for tag
 * names, user names and free text, and hex formatting for showing binary cell values.
 */
using System;
using System.Text;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using ZALBEREN.Infrastructure.Common.RegistryUtils;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using DbLogin.CommonUtils;
using System.Xml;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using ZALBEREN.Globalization;
using DbLogin.BusinessLogic;
using System.Configuration;
using Infragistics.Shared;
using DbLoginLib;
using System.Security.Cryptography;
using DbLogin.BusinessEntities;

namespace DbLogin.AdminConsole
{
    public class CommonViewHelper
    {
        /// <summary>
        /// Supplies the default server when a first connection is made.
        /// </summary>
        private static ServerBC _serverBC = new ServerBC();

        /// <summary>
        /// Server last used by ConnectDbLoginServer; a reconnect uses this value again instead of
        /// reloading it.
        /// </summary>
        public static ServerInfo _server = null;

        /// <summary>
        /// Shared session; it is replaced only when a connection is made without the reconnect
        /// flag.
        /// </summary>
        public static Session _session = new Session();

        public static Constants Constants = new Constants();

        public static bool IsResourceEnabled
        {
            get
            {
                bool result = false;
                try
                {
                    if (ConfigurationManager.AppSettings["ResourceEnabled"] != null)
                    {
                        // Compares lower-cased, so "True" and "TRUE" also give true; any other
                        // value, or a missing key, gives false.
                        return bool.TrueString.ToLower() == ConfigurationManager.AppSettings["ResourceEnabled"].ToLower();
                    }
                }
                catch
                {
                    // A failure while reading the configuration counts as disabled rather than
                    // reaching the caller.
                    result = false;
                }
                return result;
            }
        }
        /// <summary>
        /// Connect to DbLogin Server.
        /// </summary>
        public static bool ConnectDbLoginServer(bool isReconnect)
        {
            // A first connection starts a fresh session and reloads the default server; a
            // reconnect keeps both and goes straight to Connect.
            if (!isReconnect)
            {
                _session = new Session();
            }
            if (!isReconnect)
            {
                _server = _serverBC.GetDefault();
                if (_server == null)
                {
                    // With no default server there is nothing to connect to, so the user is told
                    // and false is returned before any network call.
                    MessageBox.Show(MessageFactory.GetString("CANNOT_WRITE_TO_REGISTRY"), Constants.ApplicationName);
                    return false;
                }
            }

            string error = string.Empty;
            try
            {
                // An empty server name means no server is configured yet; the user enters one, and
                // on OK the name and port are written to the registry so the next start finds
                // them.
                if (_server != null && _server.Name == string.Empty)
                {
                    ConfigureConnection connect = new ConfigureConnection();
                    if (connect.ShowDialog() == DialogResult.OK)
                    {
                        _server = connect.Server;

                        RegistryHelper.SaveSetting(string.Empty, RegKey.RK_SERVERNAME, _server.Name);
                        RegistryHelper.SaveSetting(string.Empty, RegKey.RK_SERVERPORT, _server.Port + string.Empty);
                    }
                }
                // The port is made a string by concatenating it with an empty string, since
                // Connect takes its port as text.
                if (!_session.Connect(_server.Name, _server.Port + string.Empty, Constants.ClientMaxBufferSize, Constants.ServerMaxBufferSize, ref error))
                {
                    MessageBoxEx.ShowErrorMessage(Constants.SERVER_CONNECT_FAILED + error);
                    return false;
                }
                if (!_session.GrantSession(string.Empty, string.Empty, null, true, ref error ))
                {
                    // An authentication failure is thrown rather than returned, so the catch below
                    // shows it to the user and false is returned.
                    throw new Exception(Constants.DBLOGIN_AUTHENTICATE + error);                    
                }
                // A session id of -1 after a successful grant still counts as not connected.
                if (_session.m_sid == -1)
                {
                    return false;
                }
                return true;
            }
            catch (Exception ex)
            {
                MessageBoxEx.ShowErrorMessage(ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Set default item for listview control
        /// </summary>
        /// <param name="listViewControl">listview control</param>
        public static void SetListViewDefaultItem(UltraListView listViewControl, string key, string value)
        {
            // The value serves both as the item's value and as its only sub-item, so the same text
            // shows in each column that is bound.
            UltraListViewItem item = new UltraListViewItem(value, new object[] { value });
            item.Key = key;
            listViewControl.Items.Add(item);
        }
        /// <summary>
        /// Search the next focus row of grid view
        /// </summary>
        public static UltraGridRow SearchNextFocusRow(UltraGrid gvControl)
        {
            UltraGridRow result = null;
            // Returns null when the grid is empty or nothing is selected; only the first selected
            // row is considered.
            if (gvControl.Rows.Count == 0 || gvControl.Selected.Rows.Count == 0)
            {
                return null;
            }
            result = gvControl.Selected.Rows[0];
            // Moves to the row after the selection when one exists, else to the row before it;
            // with 5 rows and index 4 selected, the result is index 3. A negative ListIndex
            // returns the selected row itself.
            if (result.ListIndex >= 0 && result.ListIndex < gvControl.Rows.Count - 1)
            {//search next
                result = result.GetSibling(SiblingRow.Next);
            }
            else if (result.ListIndex == gvControl.Rows.Count - 1)
            {//search previous
                result = result.GetSibling(SiblingRow.Previous);
            }
            return result;
        }
        /// <summary>
        /// Delete the selected row in grid view and Selected the next row focus.
        /// </summary>
        public static void DeleteSelectedRow(UltraGrid gvControl)
        {
            // The next row must be found before deleting, because the selection it is based on is
            // gone afterwards.
            UltraGridRow nextFocusRow = SearchNextFocusRow(gvControl);

            if (gvControl.Selected.Rows.Count > 0)
            {
                // Passing false deletes without showing a confirmation prompt.
                gvControl.DeleteSelectedRows(false);
            }

            if (nextFocusRow != null)
            {
                // Clearing first leaves only the neighbour row selected, and activating it moves
                // focus there as well.
                gvControl.Selected.Rows.Clear();
                gvControl.Selected.Rows.Add(nextFocusRow);
                nextFocusRow.Activate();
            }
        }
        /// <summary>
        /// Binding data to combo editor
        /// </summary>
        /// <param name="control">control</param>
        /// <param name="dataSource">datasource</param>
        /// <param name="valueMember">valuemember</param>
        /// <param name="displayMember">display member</param>
        /// <param name="isFirstItemSelected">isFirstItemSelected</param>
        public static void BindingToComboEditor(UltraComboEditor control, object dataSource, string valueMember, string displayMember, bool isFirstItemSelected)
        {
            // The value and display members are set before DataBind so that binding uses them.
            control.DataSource = dataSource;
            control.ValueMember = valueMember;
            control.DisplayMember = displayMember;
            control.DataBind();
            // Selecting only when items exist avoids setting an index on an empty list.
            if (isFirstItemSelected && control.Items.Count > 0)
            {
                //select first item
                control.SelectedIndex = 0;
            }
        }
        /// <summary>
        /// Add a default item to combo editor
        /// </summary>
        /// <param name="control">control</param>
        /// <param name="value">value</param>
        /// <param name="text">text</param>
        /// <param name="isSelected">isSelected</param>
        public static void AddDefaultItem(UltraComboEditor control, string value, string text, bool isSelected)
        {
            // The item is added at the end of the list with the given data value and display text.
            ValueListItem item = new ValueListItem(value, text);
            control.Items.Add(item);
        }
        /// <summary>
        /// Sets the combo selected by text.
        /// </summary>
        /// <param name="control">The control.</param>
        /// <param name="text">The text.</param>
        public static void SetComboSelectedByText(UltraComboEditor control, string text)
        {
            int selectIndex = -1;

            if (!string.IsNullOrEmpty(text))
            {
                foreach (ValueListItem item in control.Items)
                {
                    // Matches on each item's DataValue, not its display text, and a non-string
                    // DataValue never equals the string; the first match wins.
                    if (item.DataValue.Equals(text))
                    {
                        selectIndex = item.ListIndex;
                        break;
                    }
                }

                // If text is empty or nothing matches, the current selection is left as it is.
                if (selectIndex >= 0)
                {
                    control.SelectedIndex = selectIndex;
                }
            }
        }
        /// <summary>
        /// Validate XML Tag
        /// </summary>
        /// <param name="p">tag</param>
        public static bool ValidXmlTag(string p)
        {       
            bool result = true;
            try
            {   
                XmlDocument doc = new XmlDocument();
                doc.CreateXmlDeclaration("1.0", "utf-8", null);
                // CreateElement throws on names that XML does not allow, and the catch turns that
                // into false.
                doc.CreateElement(p);
                // Needs at least two characters: a letter first, then word characters, and no
                // leading "xml" in any case; so "a" and "XmlTag" both return false.
                Regex r = new Regex(@"^(?!xml)[a-zA-Z]\w+$", RegexOptions.IgnoreCase);
                if (!r.IsMatch(p))
                {
                    result = false; // Syntax error
                }
            }
            catch
            {
                result = false;
            }
            return result;
        }
        /// <summary>
        /// Validate user name.
        /// </summary>
        /// <param name="p">user name</param>
        public static bool ValidUserName(string p)
        {
            bool result = true;
            try
            {   
                // The first character must fall outside the range in the first class; up to 31
                // more may follow, none of them a double quote, plus, hash, comma, backslash,
                // semicolon or angle bracket, so valid names are 1 to 32 characters long.
                Regex r = new Regex(@"^[^\001-\057][^""\+#,\\;<>]{0,31}$");
                if (!r.IsMatch(p))
                {
                    result = false; // Syntax error
                }
            }
            catch
            {
                result = false;
            }
            return result;
        }
        /// <summary>
        /// Validate that the text contains no special characters.
        /// </summary>
        /// <param name="p">text</param>
        internal static bool ValidSpecialChar(string p)
        {
            bool result = true;
            try
            {   
                // Inside the class the pipe is literal, so letters, digits, underscore, pipe,
                // hyphen, dot, whitespace and apostrophe are allowed; the text must not be empty
                // or start with "xml" in any case.
                Regex r = new Regex(@"^(?!xml)[a-zA-Z0-9_|\-|\.|\s|']+$", RegexOptions.IgnoreCase);
                if (!r.IsMatch(p))
                {
                    result = false; // Syntax error
                }
            }
            catch
            {
                result = false;
            }
            return result;
        }
        #region For display binary cell value purpuse
        /// <summary>
        /// Convert string to hex string
        /// </summary>
        /// <param name="asciiString">string</param>
        public static string ConvertToHex(string asciiString)
        {
            string hex = "";
            string str = asciiString;
            for (int i = 0; i < str.Length; i++)
            {
                char c = str[i];
                int tmp = c;
                // Each character's code is written as at least two lowercase hex digits, so "AB"
                // becomes "4142"; a code above 0xFF gives more digits.
                hex += string.Format("{0:x2}", Convert.ToUInt32(tmp.ToString()));
            }
            return hex;
        }
        /// <summary>
        /// Hex string dump
        /// </summary>
        /// <param name="value">value</param>
        /// <param name="bytesPerLine">bytes per line</param>
        public static string HexDump(string value, int bytesPerLine)
        {
            // ASCII encoding turns any non-ASCII character into '?' before the dump.
            byte[] ba = ASCIIEncoding.ASCII.GetBytes(value);
            return HexDump(ba, bytesPerLine);
        }
        /// <summary>
        /// Hex string dump. this method can be used for display string contained binary data
        /// </summary>
        /// <param name="ba">byte array</param>
        /// <param name="bytesPerLine">bytes per line</param>
        public static string HexDump(byte[] ba, int bytesPerLine)
        {
            // Create a primary StringBuilder to build the final output.
            System.Text.StringBuilder sb = new System.Text.StringBuilder();

            int i = 0;
            int k = 0;

            for (i = 0; i < ba.Length; i++)
            {
                // At each line boundary, the text of the line just finished is written, then a new
                // line is started with its six-digit starting offset; with 16 bytes per line,
                // lines begin with 000000, 000016, 000032.
                if ((i % bytesPerLine) == 0)
                {
                    if (i == 0)
                    {
                        // Multiplying by i here always gives 0, because i is 0 on this branch.
                        sb.AppendFormat("{0}{1:d6}: ", "", (i * bytesPerLine));
                    }
                    else
                    {
                        k = i / bytesPerLine;
                        sb.AppendFormat("   {0}", Encoding.ASCII.GetString(ba, ((k - 1) * bytesPerLine), bytesPerLine));
                        sb.AppendFormat("{0}{1:d6}: ", Environment.NewLine, (k * bytesPerLine));
                    }
                }
                // Append the current Hex byte.
                sb.AppendFormat("{0:X2} ", ba[i]);
            }
            // Add trailing spaces, as needed, to align the final Ascii dump.
            if (ba.Length <= bytesPerLine)
            {
                // A single line, or empty input, gets its text right after the hex bytes with no
                // padding; an empty array gives just three spaces.
                sb.AppendFormat("   {0}", Encoding.ASCII.GetString(ba, 0, ba.Length));
            }
            else if (i == ba.Length)
            {
                int m = 0;
                int n = 0;
                // m is the number of byte slots missing from the last line, and m*4+6 spaces are
                // written; with 16 per line and 20 bytes, k is 1, 4 bytes are left, m is 12 and 54
                // spaces are written.
                m = (bytesPerLine - (ba.Length - (k * bytesPerLine)));
                for (n = 0; n <= ((m * 4) + 5); n++)
                {
                    sb.AppendFormat("{0}", " ");
                }
                sb.AppendFormat("   {0}", Encoding.ASCII.GetString(ba, (k * bytesPerLine), (ba.Length - (k * bytesPerLine))));
            }

            // Displays the final output string.
            return sb.ToString();
        }
        #endregion
    }
}
