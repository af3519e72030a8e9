/*
 * Lists the client IDs that hold tokens on the server, built by parsing the server's
 * logged-on-users XML into the `_tokens` list that the whole form shares. `LoadTokens` rebuilds
 * `_tokens` and binds the grid to a new table made from it. `GetSelectedToken` maps the chosen
 * grid row back to `_tokens` through the hidden CID column, so the grid and the list must always
 * come from the same load. The allocation dialog reloads the tokens only when it closes with OK.
 * The logged-on users dialog always reloads them.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.Xml;
using Infragistics.Win.UltraWinGrid;
using DbLogin.BusinessEntities;
using DbLogin.CommonUtils;
using SyriRia;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.Exceptions;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;

namespace DbLogin.AdminConsole
{
    /// <summary>
    /// Access tokens: one row per client ID that holds tokens on the server, with the named and
    /// pool tokens in use. Opens the named allocation of a token and the logged-on users.
    /// </summary>
    public partial class AccessToken : FormBase
    {
        /// <summary>
        /// Supplies the message texts shown when loading fails or nothing is selected.
        /// </summary>
        private Constants Constants = new Constants();
        /// <summary>
        /// One entry per client ID; it is replaced, not updated, on every load.
        /// </summary>
        private List<TokenInfo> _tokens = new List<TokenInfo>();

        public AccessToken()
        {
            InitializeComponent();
        }

        protected override void OnLoad(EventArgs e)
        {
            // The grid is filled before the base Load handlers run.
            LoadTokens();
            UIFactory.Instance.AddForm(this);
            base.OnLoad(e);
        }

        /// <summary>
        /// Client names by client ID (slot), as the logged-on users list shows them.
        /// </summary>
        private Dictionary<int, string> GetClientNames()
        {
            // Built from the last load only, so clients with no slots in use get no name here.
            Dictionary<int, string> names = new Dictionary<int, string>();
            foreach (TokenInfo token in _tokens)
            {
                names[token.CID] = token.DisplayName;
            }
            // Always added, and it overwrites any entry for the same ID, so the logged-on users
            // list can name this client even when it holds no tokens.
            names[(int)DbLogin.CommonUtils.Constants.ClientMaxBufferSize] = DbLogin.CommonUtils.Constants.ApplicationName;
            return names;
        }

        /// <summary>
        /// Builds the tokens from the server's logged-on users: each slot "N&lt;cid&gt;" holds a named
        /// token of client cid, "P&lt;cid&gt;" one from its pool. The server reports no licensed counts,
        /// limits or expiry to this client, so they stay at zero and no named allocation passes
        /// AllocateToken's limit check.
        /// </summary>
        private void LoadTokens()
        {
            // Reset first, so a failed load shows an empty grid rather than the previous rows.
            _tokens = new List<TokenInfo>();
            try
            {
                string xml = DbLoginIf.GetLUSXML();
                if (!string.IsNullOrEmpty(xml))
                {
                    XmlDocument doc = new XmlDocument();
                    // No external DTDs or entities are fetched while parsing the server's XML.
                    doc.XmlResolver = null;
                    doc.LoadXml(xml);
                    foreach (XmlNode slot in doc.SelectNodes("//LUS/SLOTS/SLS"))
                    {
                        string text = slot.InnerText;
                        int cid;
                        // Skips texts such as "N" or "Nx"; only the part after the first character
                        // must parse as a number.
                        if (text.Length < 2 || !int.TryParse(text.Substring(1), out cid))
                            continue;
                        // Slots are grouped by client ID: "N3", "P3", "N3" give one token for CID
                        // 3 with 2 named and 1 pool in use.
                        TokenInfo token = _tokens.Find(t => t.CID == cid);
                        if (token == null)
                        {
                            token = new TokenInfo();
                            token.CID = cid;
                            token.DisplayName = cid == (int)DbLogin.CommonUtils.Constants.ClientMaxBufferSize ? DbLogin.CommonUtils.Constants.ApplicationName : cid.ToString();
                            _tokens.Add(token);
                        }
                        // Any first letter other than 'N' is counted as a pool token.
                        if (text[0] == 'N')
                            token.CurNamedTokenCount++;
                        else
                            token.CurPoolTokenCount++;
                    }
                }
            }
            catch (Exception ex)
            {
                // Tokens parsed before the failure stay in `_tokens` and are still shown below.
                ExceptionHelper.ProcessException(ex, "Presentation");
                MessageBoxEx.ShowErrorMessage(Constants.DATALOADING_ERROR);
            }

            // The column order must match the value order in `Rows.Add` below.
            DataTable table = new DataTable("Tokens");
            table.Columns.Add("CID", typeof(int));
            table.Columns.Add("Token", typeof(string));
            table.Columns.Add("Total", typeof(int));
            table.Columns.Add("NamedLimit", typeof(int));
            table.Columns.Add("PoolLimit", typeof(int));
            table.Columns.Add("NamedAllocated", typeof(int));
            table.Columns.Add("NamedInUse", typeof(int));
            table.Columns.Add("PoolInUse", typeof(int));
            foreach (TokenInfo token in _tokens)
            {
                table.Rows.Add(new object[] { token.CID, token.DisplayName, token.TotalTokenCount, token.NamedAllocLimit,
                    token.PoolAllocLimit, token.AllocatedNamedTokenCount, token.CurNamedTokenCount, token.CurPoolTokenCount });
            }
            gvTokens.SetDataBinding(table, "");
            // Hidden after each bind; `GetSelectedToken` still reads this column.
            gvTokens.DisplayLayout.Bands[0].Columns["CID"].Hidden = true;
        }

        private TokenInfo GetSelectedToken()
        {
            // The first selected row wins; the active row is the fallback when nothing is
            // selected.
            UltraGridRow row = gvTokens.Selected.Rows.Count > 0 ? gvTokens.Selected.Rows[0] : gvTokens.ActiveRow;
            if (row == null)
                return null;
            int cid = Convert.ToInt32(row.Cells["CID"].Value);
            // Null when the row's CID is not in the current `_tokens`.
            return _tokens.Find(t => t.CID == cid);
        }

        private void AllocateSelectedToken()
        {
            TokenInfo token = GetSelectedToken();
            if (token == null)
            {
                MessageBoxEx.ShowErrorMessage(Constants.NO_ITEM_SELECTED);
                return;
            }
            AllocateToken form = new AllocateToken();
            form.SelectedToken = token;
            // The grid is reloaded only when the dialog returns OK.
            DialogResult result = form.ShowDialog(this);
            form.Dispose();
            if (result == DialogResult.OK)
                LoadTokens();
        }

        private void btnAllocate_Click(object sender, EventArgs e)
        {
            AllocateSelectedToken();
        }

        private void gvTokens_DoubleClickRow(object sender, DoubleClickRowEventArgs e)
        {
            // Clearing first makes the double-clicked row the first selected row, which
            // `GetSelectedToken` reads.
            gvTokens.Selected.Rows.Clear();
            e.Row.Selected = true;
            AllocateSelectedToken();
        }

        private void btnLoggedOnUsers_Click(object sender, EventArgs e)
        {
            LoggedOnUsers form = new LoggedOnUsers();
            // Names come from the tokens as they stood before the dialog opened.
            form.cidDictionary = GetClientNames();
            form.ShowDialog(this);
            form.Dispose();
            // Kicks and rebuilt tokens change the tokens in use.
            LoadTokens();
        }

        private void btnRefresh_Click(object sender, EventArgs e)
        {
            LoadTokens();
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            // Closes explicitly, in addition to this button's Cancel result.
            Close();
        }

        private void AccessToken_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F1)
            {
                // F1 opens this form's help, and `Handled` stops further handling of the key.
                HelpFile.GetHelp(this, "18", "", e.KeyCode.ToString());
                e.Handled = true;
            }
        }
    }
}
