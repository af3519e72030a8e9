/*
 * Shows the user slots that are currently logged on, fetched as XML through SyriRia.DbLoginIf, in
 * a read-only grid, and lets the operator kick users, rebuild tokens or clear old connections.
 * RefreshTable fetches the XML and CreateTableFromXML parses it into the shared DataTable dt, with
 * one row per slot, and dt is bound to gvLUS. Each action handler sets the processing flag, calls
 * a DbLoginIf routine, shows an error carrying the returned code if that code is nonzero, and
 * otherwise refreshes the grid. Window position and state are read from the registry when the form
 * is shown and written back when it closes.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Data;
using System.Windows.Forms;
using Microsoft.Win32;
using Microsoft.VisualBasic;
using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;
using SyriRia;

namespace DbLogin.AdminConsole
{
    public class LoggedOnUsers : Form
    {
        #region Designer fields

        private System.ComponentModel.IContainer components;
        private Infragistics.Win.Misc.UltraPanel ultraPanel1;
        private Infragistics.Win.UltraWinGrid.UltraGrid gvLUS;
        private Infragistics.Win.Misc.UltraButton btnKickAll;
        private Infragistics.Win.Misc.UltraButton btnKickClient;
        private Infragistics.Win.Misc.UltraButton btnKickUser;
        private Infragistics.Win.Misc.UltraButton btnClose;
        private Infragistics.Win.Misc.UltraButton btnRebuild;
        private Infragistics.Win.Misc.UltraButton btnClearOldConnections;
        private Infragistics.Win.Misc.UltraButton btnRefresh;
        private Infragistics.Win.Misc.UltraPanel ultraPanel2;

        #endregion

        /// <summary>Clean up any resources being used.</summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>Required method for Designer support - do not modify the contents of this method with the code editor.</summary>
        private void InitializeComponent()
        {
            Infragistics.Win.UltraWinGrid.UltraGridBand band0 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Band 0", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UID");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("USERNAME");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("USERLEVEL");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CLIENT");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LASTUSED");
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("GUEST");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TT");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CID");
            this.ultraPanel1 = new Infragistics.Win.Misc.UltraPanel();
            this.ultraPanel2 = new Infragistics.Win.Misc.UltraPanel();
            this.btnKickUser = new Infragistics.Win.Misc.UltraButton();
            this.btnKickClient = new Infragistics.Win.Misc.UltraButton();
            this.btnKickAll = new Infragistics.Win.Misc.UltraButton();
            this.btnClearOldConnections = new Infragistics.Win.Misc.UltraButton();
            this.btnRebuild = new Infragistics.Win.Misc.UltraButton();
            this.btnRefresh = new Infragistics.Win.Misc.UltraButton();
            this.btnClose = new Infragistics.Win.Misc.UltraButton();
            this.gvLUS = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.ultraPanel1.ClientArea.SuspendLayout();
            this.ultraPanel1.SuspendLayout();
            this.ultraPanel2.ClientArea.SuspendLayout();
            this.ultraPanel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gvLUS)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraPanel1
            // 
            this.ultraPanel1.ClientArea.Controls.Add(this.ultraPanel2);
            this.ultraPanel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.ultraPanel1.Location = new System.Drawing.Point(0, 389);
            this.ultraPanel1.Name = "ultraPanel1";
            this.ultraPanel1.Size = new System.Drawing.Size(782, 53);
            this.ultraPanel1.TabIndex = 0;
            this.ultraPanel1.Text = "ultraPanel1";
            // 
            // ultraPanel2
            // 
            this.ultraPanel2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            // 
            // ultraPanel2.ClientArea
            // 
            this.ultraPanel2.ClientArea.Controls.Add(this.btnKickUser);
            this.ultraPanel2.ClientArea.Controls.Add(this.btnKickClient);
            this.ultraPanel2.ClientArea.Controls.Add(this.btnKickAll);
            this.ultraPanel2.ClientArea.Controls.Add(this.btnClearOldConnections);
            this.ultraPanel2.ClientArea.Controls.Add(this.btnRebuild);
            this.ultraPanel2.ClientArea.Controls.Add(this.btnRefresh);
            this.ultraPanel2.ClientArea.Controls.Add(this.btnClose);
            this.ultraPanel2.Location = new System.Drawing.Point(3, 8);
            this.ultraPanel2.Name = "ultraPanel2";
            this.ultraPanel2.Size = new System.Drawing.Size(769, 37);
            this.ultraPanel2.TabIndex = 7;
            this.ultraPanel2.Text = "ultraPanel2";
            // 
            // btnKickUser
            // 
            this.btnKickUser.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnKickUser.Location = new System.Drawing.Point(89, 0);
            this.btnKickUser.Name = "btnKickUser";
            this.btnKickUser.Size = new System.Drawing.Size(90, 37);
            this.btnKickUser.TabIndex = 0;
            this.btnKickUser.Text = "Kick &Selected";
            this.btnKickUser.Click += new System.EventHandler(this.btnKickUser_Click);
            // 
            // btnKickClient
            // 
            this.btnKickClient.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnKickClient.Location = new System.Drawing.Point(183, 0);
            this.btnKickClient.Name = "btnKickClient";
            this.btnKickClient.Size = new System.Drawing.Size(90, 37);
            this.btnKickClient.TabIndex = 1;
            this.btnKickClient.Text = "Kick &Client";
            this.btnKickClient.Click += new System.EventHandler(this.btnKickClient_Click);
            // 
            // btnKickAll
            // 
            this.btnKickAll.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnKickAll.Location = new System.Drawing.Point(276, 0);
            this.btnKickAll.Name = "btnKickAll";
            this.btnKickAll.Size = new System.Drawing.Size(90, 37);
            this.btnKickAll.TabIndex = 2;
            this.btnKickAll.Text = "Kick &All";
            this.btnKickAll.Click += new System.EventHandler(this.btnKickAll_Click);
            // 
            // btnClearOldConnections
            // 
            this.btnClearOldConnections.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnClearOldConnections.Location = new System.Drawing.Point(369, 0);
            this.btnClearOldConnections.Name = "btnClearOldConnections";
            this.btnClearOldConnections.Size = new System.Drawing.Size(123, 37);
            this.btnClearOldConnections.TabIndex = 3;
            this.btnClearOldConnections.Text = "Clear old connections";
            this.btnClearOldConnections.Click += new System.EventHandler(this.btnClearOldConnections_Click);
            // 
            // btnRebuild
            // 
            this.btnRebuild.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnRebuild.Location = new System.Drawing.Point(494, 0);
            this.btnRebuild.Name = "btnRebuild";
            this.btnRebuild.Size = new System.Drawing.Size(90, 37);
            this.btnRebuild.TabIndex = 4;
            this.btnRebuild.Text = "Rebuild";
            this.btnRebuild.Click += new System.EventHandler(this.btnRebuild_Click);
            // 
            // btnRefresh
            // 
            this.btnRefresh.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnRefresh.Location = new System.Drawing.Point(587, 0);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(90, 37);
            this.btnRefresh.TabIndex = 5;
            this.btnRefresh.Text = "Refresh";
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // btnClose
            // 
            this.btnClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Location = new System.Drawing.Point(680, 0);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(90, 37);
            this.btnClose.TabIndex = 6;
            this.btnClose.Text = "Close";
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // gvLUS
            // 
            this.gvLUS.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            appearance1.TextHAlignAsString = "Left";
            ultraGridColumn1.Header.Appearance = appearance1;
            ultraGridColumn1.Header.Caption = "Slot";
            ultraGridColumn1.Header.VisiblePosition = 0;
            ultraGridColumn1.Width = 107;
            appearance2.TextHAlignAsString = "Left";
            ultraGridColumn2.Header.Appearance = appearance2;
            ultraGridColumn2.Header.Caption = "Name";
            ultraGridColumn2.Header.VisiblePosition = 1;
            ultraGridColumn2.Width = 113;
            ultraGridColumn3.Header.Caption = "Level";
            ultraGridColumn3.Header.VisiblePosition = 2;
            ultraGridColumn3.Width = 114;
            appearance3.TextHAlignAsString = "Left";
            ultraGridColumn4.Header.Appearance = appearance3;
            ultraGridColumn4.Header.Caption = "Client";
            ultraGridColumn4.Header.VisiblePosition = 3;
            ultraGridColumn4.Width = 114;
            ultraGridColumn5.Format = "G";
            appearance4.TextHAlignAsString = "Left";
            ultraGridColumn5.Header.Appearance = appearance4;
            ultraGridColumn5.Header.Caption = "Last Used";
            ultraGridColumn5.Header.VisiblePosition = 4;
            ultraGridColumn5.Width = 114;
            ultraGridColumn6.Header.Caption = "Guest";
            ultraGridColumn6.Header.VisiblePosition = 5;
            ultraGridColumn6.Width = 112;
            ultraGridColumn7.Header.Caption = "Named";
            ultraGridColumn7.Header.VisiblePosition = 6;
            ultraGridColumn7.Width = 106;
            ultraGridColumn8.Header.VisiblePosition = 7;
            ultraGridColumn8.Hidden = true;
            band0.Columns.AddRange(new object[] {
            ultraGridColumn1,
            ultraGridColumn2,
            ultraGridColumn3,
            ultraGridColumn4,
            ultraGridColumn5,
            ultraGridColumn6,
            ultraGridColumn7,
            ultraGridColumn8});
            band0.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            band0.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            this.gvLUS.DisplayLayout.BandsSerializer.Add(band0);
            this.gvLUS.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True;
            this.gvLUS.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.gvLUS.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow;
            this.gvLUS.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
            this.gvLUS.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.gvLUS.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.gvLUS.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.gvLUS.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gvLUS.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.gvLUS.Location = new System.Drawing.Point(0, 0);
            this.gvLUS.Name = "gvLUS";
            this.gvLUS.Size = new System.Drawing.Size(782, 389);
            this.gvLUS.TabIndex = 0;
            // 
            // LoggedOnUsers
            // 
            this.AcceptButton = this.btnRefresh;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(782, 442);
            this.Controls.Add(this.gvLUS);
            this.Controls.Add(this.ultraPanel1);
            this.Name = "LoggedOnUsers";
            this.Text = "Logged On Users";
            this.Shown += new System.EventHandler(this.LoggedOnUsers_Shown);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.LoggedOnUsers_FormClosing);
            this.ultraPanel1.ClientArea.ResumeLayout(false);
            this.ultraPanel1.ResumeLayout(false);
            this.ultraPanel2.ClientArea.ResumeLayout(false);
            this.ultraPanel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gvLUS)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        #region Instance variables

        /// <summary>
        /// Maps a numeric client id to a display name while rows are parsed; it is read without a
        /// null check, so the caller must assign it before any slot is parsed.
        /// </summary>
        public Dictionary<int, string> cidDictionary;
        /// <summary>
        /// Created on the first non-empty parse and then reused; later refreshes clear and refill
        /// its rows instead of replacing the table.
        /// </summary>
        private DataTable dt;
        /// <summary>
        /// Blocks a second action from starting while a server call or confirmation dialog is still
        /// running; each handler clears it before returning normally.
        /// </summary>
        private bool processing;

        #endregion

        #region Constructor

        public LoggedOnUsers()
        {
            InitializeComponent();
        }

        #endregion

        #region Methods

        /// <summary>
        /// Column names match the grid column keys set in InitializeComponent, so binding picks up
        /// the captions, order and widths configured there, including the hidden CID column.
        /// </summary>
        private void CreateDataTable()
        {
            dt = new DataTable(MessageFactory.GetString("LOGGED_ON_USERS", "Logged On Users"));
            dt.Columns.Add("UID", typeof(uint));
            dt.Columns.Add("USERNAME", typeof(string));
            dt.Columns.Add("USERLEVEL", typeof(int));
            dt.Columns.Add("CLIENT", typeof(string));
            dt.Columns.Add("LASTUSED", typeof(DateTime));
            dt.Columns.Add("GUEST", typeof(bool));
            dt.Columns.Add("TT", typeof(bool));
            dt.Columns.Add("CID", typeof(uint));
        }

        private void CreateTableFromXML(string xml)
        {
            // A null or empty reply leaves the existing rows and the grid as they were.
            if (string.IsNullOrEmpty(xml))
                return;

            XmlDocument doc = new XmlDocument();
            XmlNodeList lusList;
            uint uid;
            string username;
            int userlevel;
            string client;
            DateTime lastUsed;
            bool guest;
            bool otmEnabled;
            int cid;

            if (dt == null)
                CreateDataTable();

            // Suspends grid painting while the rows are cleared and re-added; EndUpdate at the end
            // of the method resumes it.
            gvLUS.BeginUpdate();
            dt.Rows.Clear();

            // If the LUSNAME registry value holds a path, the raw XML is written to that file
            // before parsing, replacing any earlier content.
            string LUSName = Convert.ToString(Registry.GetValue(
                "HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin",
                "LUSNAME", ""));
            if (!string.IsNullOrEmpty(LUSName))
            {
                System.IO.StreamWriter sw1;
                sw1 = new System.IO.StreamWriter(LUSName);
                sw1.Write(xml);
                sw1.Close();
            }
            doc.LoadXml(xml);
            // The //LUS expression selects every LUS element at any depth in the document.
            lusList = doc.SelectNodes("//LUS");
            foreach (XmlNode luss in lusList)
            {
                // UID is read as hexadecimal, so the text "1A" is stored as 26 and the grid shows
                // that decimal value.
                uid = uint.Parse(luss.SelectSingleNode("UID").InnerText, System.Globalization.NumberStyles.HexNumber);
                username = luss.SelectSingleNode("USERNAME").InnerText;
                userlevel = int.Parse(luss.SelectSingleNode("USERLEVEL").InnerText);
                lastUsed = DateTime.Parse(luss.SelectSingleNode("LASTUSED").InnerText);
                // Any GUEST text other than exactly "0" counts as a guest, for example "1".
                if (luss.SelectSingleNode("GUEST").InnerText != "0")
                    guest = true;
                else
                    guest = false;
                // Adds one row for each SLOTS/SLS child, so a user with three slots gives three
                // rows that share the same UID and name, and a LUS with no slots adds no row.
                foreach(XmlNode cidStuff in luss.SelectNodes("SLOTS/SLS"))
                {
                    client = cidStuff.InnerText;
                    // The first character is a flag: "N" sets the TT column, which is captioned
                    // Named. The rest is the decimal client id, so "N42" gives true and 42.
                    otmEnabled = (client.Substring(0, 1) == "N");
                    client = client.Remove(0, 1);
                    cid = int.Parse(client);
                    if (cidDictionary.ContainsKey(cid))
                        client = cidDictionary[cid];
                    else
                    {
                        // If an id above 65535 is not in the dictionary, it is looked up again at
                        // id minus 65536 and marked " (S)". With 42 mapped to "PC1", id 65578
                        // shows "PC1 (S)"; with no match, the number itself is shown.
                        if (cid > 65535 && cidDictionary.ContainsKey(cid - 65536))
                            client = cidDictionary[cid - 65536] + " (S)";
                        else
                            client = cid.ToString();
                    } // End if (cidDictionary.ContainsKey(cid))
                    // Value order must follow the column order created in CreateDataTable.
                    dt.Rows.Add(new object[] { uid, username, userlevel, client, lastUsed, guest, otmEnabled, cid });
                } // End foreach(XmlNode cidStuff.SelectNodes("SLOTS/SLS"))
            }
            gvLUS.EndUpdate();
        }

        private void RefreshTable()
        {
            string lusXML;

            // Used both on first show and after every successful action, so the grid always
            // reflects the server's latest list.
            lusXML = SyriRia.DbLoginIf.GetLUSXML();
            CreateTableFromXML(lusXML);
        }

        #endregion

        #region Event Handlers

        private void LoggedOnUsers_Shown(object sender, System.EventArgs e)
        {
            UIFactory.Instance.AddForm(this);
            // Reads Owner without a check, so the form expects to be shown with an owner.
            this.Icon = Owner.Icon;

            // Defaults apply when no setting is stored; a State of 0 is FormWindowState.Normal.
            this.Left = SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\LUSForm", "Left", 300);
            this.Top = SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\LUSForm", "Top", 100);
            this.Width = SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\LUSForm", "Width", 840);
            this.Height = SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\LUSForm", "Height", 637);
            this.WindowState = (FormWindowState)SyriRia.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\LUSForm", "State", 0);

            // dt is only created inside the parse, so the first fetch must run before binding; if
            // that fetch returns nothing, dt is still null here.
            RefreshTable();
            // Hide the UserLevel column
            gvLUS.DisplayLayout.Bands[0].Columns["USERLEVEL"].Hidden = true;
            gvLUS.DataSource = dt;
            // Sizes the columns to the rows currently visible, after the data is bound.
            gvLUS.DisplayLayout.Bands[0].PerformAutoResizeColumns(false, Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows);
        }

        private void btnClose_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

        private void btnRefresh_Click(object sender, System.EventArgs e)
        {
            // Ignores the click while another action is still in progress.
            if (processing)
                return;            // Add in reentrant check
            processing = true;
            RefreshTable();
            processing = false;
        }

        private void btnRebuild_Click(object sender, System.EventArgs e)
        {
            int errCode = 0;

            if (processing)
                return;            // Add in reentrant check
            processing = true;
            // A return value of zero means success; any other value is put into the
            // ERR_REBUILD_TOKENS message and the grid is not refreshed.
            errCode = SyriRia.DbLoginIf.DbCSRebuildLUSTokens();
            if (errCode != 0)
            {
                MessageBoxEx.ShowErrorMessage(string.Format(ZALBEREN.Globalization.MessageFactory.GetString("ERR_REBUILD_TOKENS"), errCode));
            }
            else
            {
                RefreshTable();
            }
            processing = false;
        }

        private void btnClearOldConnections_Click(object sender, System.EventArgs e)
        {
            int errCode = 0;

            if (processing)
                return;            // Add in reentrant check
            processing = true;
            // The "D1" argument is passed through unchanged; the result is handled in the same way
            // as a rebuild.
            errCode = SyriRia.DbLoginIf.DbCSClearOldConnections("D1");
            if (errCode != 0)
            {
                MessageBoxEx.ShowErrorMessage(String.Format(ZALBEREN.Globalization.MessageFactory.GetString("ERR_CLEAR_CONNECTIONS"), errCode));
            }
            else
            {
                RefreshTable();
            }
            processing = false;
        }

        private void btnKickAll_Click(object sender, System.EventArgs e)
        {
            int errCode = 0;

            if (processing)
                return;            // Add in reentrant check
            processing = true;

            // The dialog gets its options and display text before ShowDialog; includeServer is
            // read back after the dialog closes in the other kick handlers.
            ConfirmKick kickForm = new ConfirmKick();
            kickForm.includeServer = true;
            kickForm.disableServer = true;
            kickForm.kickList = ZALBEREN.Globalization.MessageFactory.GetString("KICK_ALL_LIST", "All users excluding self");
            DialogResult result = kickForm.ShowDialog(this);
            kickForm.Dispose();
            // Only Cancel aborts; any other dialog result goes on to the kick.
            if (result == DialogResult.Cancel)
            {
                processing = false;
                return;
            }

            // Sends the fixed "0:0" entry instead of a list of selected rows.
            errCode = SyriRia.DbLoginIf.DbCSKickUsers("0:0");
            if (errCode != 0)
            {
                MessageBoxEx.ShowErrorMessage(String.Format(ZALBEREN.Globalization.MessageFactory.GetString("ERR_KICK_USERS"), errCode));
            }
            else
            {
                RefreshTable();
            }
            processing = false;
        }

        private void btnKickUser_Click(object sender, System.EventArgs e)
        {
            string kickList = "";
            int errCode = 0;

            if (processing)
                return;            // Add in reentrant check
            processing = true;

            // The first pass builds only the confirmation text, as "UID : USERNAME : CLIENT"
            // lines; if no rows are selected, the dialog shows an empty list.
            foreach (Infragistics.Win.UltraWinGrid.UltraGridRow row in gvLUS.Selected.Rows)
            {
                if ("" == kickList)
                    kickList = row.Cells["UID"].Text + " : " + row.Cells["USERNAME"].Text + " : " + row.Cells["CLIENT"].Text;
                else
                    kickList += Environment.NewLine + row.Cells["UID"].Text + " : " + row.Cells["USERNAME"].Text + " : " + row.Cells["CLIENT"].Text;
            }

            ConfirmKick kickForm = new ConfirmKick();
            kickForm.includeServer = true;
            kickForm.disableServer = false;
            kickForm.kickList = kickList;
            DialogResult result = kickForm.ShowDialog(this);
            kickForm.Dispose();
            if (result == DialogResult.Cancel)
            {
                processing = false;
                return;
            }

            // The second pass builds the request as "UID : CID" entries joined by a line feed,
            // skipping rows whose name is "#" unless includeServer is set. Rows with UID 5 and CID
            // 42 and with UID 7 and CID 43 give "5 : 42", a line feed, then "7 : 43".
            kickList = "";
            foreach (Infragistics.Win.UltraWinGrid.UltraGridRow row in gvLUS.Selected.Rows)
            {
                if (kickForm.includeServer || row.Cells["USERNAME"].Text != "#")
                {
                    if ("" == kickList)
                        kickList = row.Cells["UID"].Text + " : " + row.Cells["CID"].Text;
                    else
                        kickList += Strings.Chr(10) + row.Cells["UID"].Text + " : " + row.Cells["CID"].Text;
                } // End if
            } // End foreach
            // Without a selection the list is empty and an empty string is sent.
            errCode = SyriRia.DbLoginIf.DbCSKickUsers(kickList);
            if (errCode != 0)
            {
                MessageBoxEx.ShowErrorMessage(String.Format(ZALBEREN.Globalization.MessageFactory.GetString("ERR_KICK_USERS"), errCode));
            }
            else
            {
                RefreshTable();
            }
            processing = false;
        }

        private void btnKickClient_Click(object sender, System.EventArgs e)
        {
            // Holds each distinct client id found among the selected rows.
            System.Collections.Generic.List<uint> cids = new System.Collections.Generic.List<uint>();
            string kickList = "";
            int errCode = 0;

            if (processing)
                return;            // Add in reentrant check
            processing = true;

            // Gather cid's of selected rows
            foreach (Infragistics.Win.UltraWinGrid.UltraGridRow row in gvLUS.Selected.Rows)
            {
                // The cast to uint depends on the CID column being typed uint in CreateDataTable.
                if (cids.IndexOf((uint)row.Cells["CID"].Value) < 0)
                    cids.Add((uint)row.Cells["CID"].Value);
            }

            // Scans all grid rows, not just the selected ones, so every slot on a chosen client is
            // listed; selecting one row with CID 42 lists every row whose CID is 42.
            foreach (Infragistics.Win.UltraWinGrid.UltraGridRow row in gvLUS.Rows)
            {
                if (cids.IndexOf((uint)row.Cells["CID"].Value) >= 0)
                {
                    if ("" == kickList)
                        kickList = row.Cells["UID"].Text + " : " + row.Cells["USERNAME"].Text + " : " + row.Cells["CLIENT"].Text;
                    else
                        kickList += Environment.NewLine + row.Cells["UID"].Text + " : " + row.Cells["USERNAME"].Text + " : " + row.Cells["CLIENT"].Text;
                }
            }

            ConfirmKick kickForm = new ConfirmKick();
            // Starts with server rows excluded, unlike Kick Selected, where includeServer starts
            // as true.
            kickForm.includeServer = false;
            kickForm.disableServer = false;
            kickForm.kickList = kickList;
            DialogResult result = kickForm.ShowDialog(this);
            kickForm.Dispose();
            if (result == DialogResult.Cancel)
            {
                processing = false;
                return;
            }

            kickList = "";
            // Uses the same CID filter and "#" rule as the confirmation pass, so the request
            // covers the rows that were listed.
            foreach (Infragistics.Win.UltraWinGrid.UltraGridRow row in gvLUS.Rows)
            {
                if (cids.IndexOf((uint)row.Cells["CID"].Value) >= 0)
                {
                    if (kickForm.includeServer || row.Cells["USERNAME"].Text != "#")
                    {
                        if ("" == kickList)
                            kickList = row.Cells["UID"].Text + " : " + row.Cells["CID"].Text;
                        else
                            kickList += Strings.Chr(10) + row.Cells["UID"].Text + " : " + row.Cells["CID"].Text;
                    } // End if
                } // End if
            } // End foreach
            errCode = SyriRia.DbLoginIf.DbCSKickUsers(kickList);
            if (errCode != 0)
            {
                MessageBoxEx.ShowErrorMessage(String.Format(ZALBEREN.Globalization.MessageFactory.GetString("ERR_KICK_USERS"), errCode));
            }
            else
            {
                RefreshTable();
            }
            processing = false;
        }

        private void LoggedOnUsers_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Bounds are saved only in the Normal state, so the size of a maximized window does
            // not replace the restored size.
            if (this.WindowState == FormWindowState.Normal)
            {
                SyriRia.RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\LUSForm", "Left", this.Left);
                SyriRia.RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\LUSForm", "Top", this.Top);
                SyriRia.RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\LUSForm", "Width", this.Width);
                SyriRia.RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\LUSForm", "Height", this.Height);
            }
            // A minimized window leaves the stored State as it was, so the form reopens in its
            // last non-minimized state.
            if (this.WindowState != FormWindowState.Minimized)
            {
                SyriRia.RegEdit.SaveSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbLogin\\LUSForm", "State", (int)this.WindowState);
            }
        }
        #endregion

    }
}
