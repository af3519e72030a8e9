/*
 * Resolves a typed query into address contacts, searching either the default local phonebook group
 * file or the system phonebook. The user's chosen matches go back to the caller through the
 * OnUpdateRecipients event. The constructor loads the default group, fills the data source combo,
 * picks the search field from the first non-empty query argument and runs ResolveQuery at once.
 * ResolveQuery fills _contactsToAdd from the current source and lists each contact in
 * lvSearchResults, keyed by its index. It then refreshes the banner and buttons and selects every
 * row. On Add, the keys of the selected rows index back into _contactsToAdd to build _recipients,
 * which is raised before the form closes.
 */
namespace SolviFen.Presentation
{
	using System;
	using System.Drawing;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Windows.Forms;
	
	using ZALBEREN.Globalization;
	using Infragistics.Win.UltraWinListView;
	using SolviFen.BusinessLogic;
	using SolviFen.BusinessEntities;
	using SolviFen.BusinessEntities.Enum;
	using SolviFen.Presentation.Helpers;

	public class PhoneBookResolveView : BaseForm
	{
		//Use this delegate to send list of selected recipients back to the calling form
		public event UpdateRecipientsDelegate OnUpdateRecipients;

		#region Constructor

		public PhoneBookResolveView(string queryNickName, string queryName, string queryCompany)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			
			//Globalization
			UIFactory.Instance.AddForm(this);

			// Both lists must exist before ResolveQuery runs at the end of the constructor, since
			// the search clears and refills _contactsToAdd.
			_recipients = new List<AddressContact>();
			_contactsToAdd = new List<AddressContact>();

			_phoneBookGroupBC = new PhoneBookGroupBC();
			_addressContactBC = new AddressContactBC();

			_workingPBGroup = this._phoneBookGroupBC.GetDefaultPhoneBookGroup();
			// A missing group file only produces an error message; construction goes on and the
			// search below still runs against this group.
			if(!System.IO.File.Exists(this._workingPBGroup.PBGFullName))
			{
				MessageBoxEx.ShowErrorMessage(string.Format( MessageFactory.GetString("PhoneBookGroup_FileCannotRead"), this._workingPBGroup.PBGFullName));
			}

			this._folderLookupType = _workingPBGroup.PBGFolderLookupType;

			//Group lookup is not implemented for phonebookview yet
			if (_folderLookupType == FolderLookupType.Group || _folderLookupType == FolderLookupType.GroupWithFolder)
			{
				_folderLookupType = FolderLookupType.Folder;
			}
			// SetDataSourcesCombo selects its entry from _folderLookupType, so it has to run after
			// the mapping above.
			this.SetDataSourcesCombo();

			string queryString = string.Empty;

			// In system phonebook mode ResolveQuery always searches by nickname, so only the
			// nickname argument is used here.
			if(_folderLookupType == FolderLookupType.Folder_User)
			{
				rdoNickName.CheckedIndex = 0;
				queryString = queryNickName;
			}
			else
			{
				// The precedence is nickname, then name, then company, and the first non-empty
				// argument wins; for ("", "Smith", "Acme") Name is checked and "Smith" is
				// searched, and the company is ignored.
				if(string.IsNullOrEmpty(queryNickName) 
					&& string.IsNullOrEmpty(queryName) 
					&& string.IsNullOrEmpty(queryCompany))
				{
					//Set default to Nickname
					rdoNickName.CheckedIndex = 0;
					queryString = queryNickName;
				}
				else if(!string.IsNullOrEmpty(queryNickName))
				{
					rdoNickName.CheckedIndex = 0;
					queryString = queryNickName;
				}
				else if(!string.IsNullOrEmpty(queryName))
				{
					rdoName.CheckedIndex = 0;
					queryString = queryName;
				}
				else if(!string.IsNullOrEmpty(queryCompany))
				{
					rdoCompany.CheckedIndex = 0;
					queryString = queryCompany;
				}
			}

			this.txtSearchString.Text = queryString;

			ResolveQuery();
		}
		#endregion

	
		#region Data Source Group
		/// <summary>
		/// Each option set holds a single item, so the three act as one radio group only through
		/// these handlers: checking one sets the other two to -1, meaning nothing checked.
		/// </summary>
		private void rdoNickName_ValueChanged(object sender, EventArgs e)
		{
			if(this.rdoNickName.CheckedIndex == 0)
			{
				this.rdoName.CheckedIndex = -1;
				this.rdoCompany.CheckedIndex = -1;
			}
		}
		
		private void rdoName_ValueChanged(object sender, EventArgs e)
		{	
			if(this.rdoName.CheckedIndex == 0)
			{
				this.rdoNickName.CheckedIndex = -1;
				this.rdoCompany.CheckedIndex = -1;
			}
		}

		private void rdoCompany_ValueChanged(object sender, EventArgs e)
		{
			if(this.rdoCompany.CheckedIndex == 0)
			{
				this.rdoNickName.CheckedIndex = -1;
				this.rdoName.CheckedIndex = -1;
			}
		}

		#endregion

		#region DataSource Group
		private void cbDataSource_SelectionChanged(object sender, System.EventArgs e)
		{
			// Index 0 is the local entry and index 1 the system entry, in the order
			// SetDataSourcesCombo adds them; any other index leaves the lookup type unchanged.
			if(this.cbDataSource.SelectedIndex == 0)
			{
				this._folderLookupType = FolderLookupType.Folder;
			}
			else if (this.cbDataSource.SelectedIndex == 1)
			{
				this._folderLookupType = FolderLookupType.Folder_User;
			}

			this._phoneBookGroupBC.UpdateFolderLookupType(_folderLookupType);

			//only allow phonebook maintenance when Folder is used
			this.AllowPhoneBookMaintenance();

			this.ResolveQuery();
		}

		#endregion

		#region Search Group
		private void btnFind_Click(object sender, System.EventArgs e)
		{
			this.ResolveQuery();

			// Focus moves to Add only when the search produced rows to add.
			if (this.lvSearchResults.Items.Count > 0)
			{
				this.btnAddToRecips.Focus();
				
			}
		}
		#endregion

		#region Action Buttons
		private void btnSelectAll_Click(object sender, System.EventArgs e)
		{
			this.SelectAll();
			this.btnAddToRecips.Focus();
		}

		private void btnPhonebooks_Click(object sender, System.EventArgs e)
		{
			// Any open phonebook view is closed first; InvokeLocalPhoneBookView then takes
			// CreateInst again.
			if(LocalPhoneBookView.CheckInst != null)
			{
				LocalPhoneBookView.CreateInst.Close();
			}
			this.InvokeLocalPhoneBookView();
		}

		private void btnAddToRecips_Click(object sender, System.EventArgs e)
		{
			// Selected rows are copied into _recipients before the event is raised, and the form
			// closes last; with nothing selected, subscribers receive an empty list.
			this.AddQueryResultsToRecipients();
			this.UpdateRecipients();
			this.Close();
		}


		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}
		#endregion

		#region Private Methods
		private void UpdateRecipients()
		{
			if(this.OnUpdateRecipients != null)
			{
				// Subscribers receive the form's own _recipients list instance.
				this.OnUpdateRecipients(this._recipients);
			}
		}

		private void InvokeLocalPhoneBookView()
		{
			LocalPhoneBookView localPhoneBookView = LocalPhoneBookView.CreateInst;
			localPhoneBookView.CurrentPBGroup = this._workingPBGroup;

			//register to receive PhoneBookGroup selected
			localPhoneBookView.OnPhoneBookGroup_SelectionChanged += new PhoneBookGroup_SelectionChanged(this.PhoneBookGroup_SelectionChanged);
			
			localPhoneBookView.ShowDialog();			
		}

		private void PhoneBookGroup_SelectionChanged(PhoneBookGroup pbGroup)
		{
			this._workingPBGroup = pbGroup;
			// The local entry's text is rebuilt from PBGFolder followed by PBGName, whereas
			// SetDataSourcesCombo uses PBGFullName.
			this.cbDataSource.Items[0].DisplayText = MessageFactory.GetString("PhoneBookGroup_Local") + ", " + this._workingPBGroup.PBGFolder + this._workingPBGroup.PBGName;
			cbDataSource.Refresh();
			ResolveQuery();
			
		}

		private void SetDataSourcesCombo()
		{
			//1. populate Data Source combobox
			// text format is: Phonebook Group Name + phonebook file name (full path)
			string ds1 = MessageFactory.GetString("PhoneBookGroup_Local") + ", " + this._workingPBGroup.PBGFullName;
			string ds2 = MessageFactory.GetString("PhoneBookGroup_System");
			this.cbDataSource.Items.Add(ds1);
			this.cbDataSource.Items.Add(ds2);

			//2. Set cbDataSource to current data source type
			if (this._folderLookupType == FolderLookupType.Folder)
			{
				this.cbDataSource.SelectedIndex = 0;
			}
			else
			{
				this.cbDataSource.SelectedIndex = 1;
			}
		}

		private void ResolveQuery()
		{
			// In Folder mode the checked option picks the search type; if none is checked, no
			// search runs, but the banner, buttons and selection below still refresh against the
			// rows already listed.
			if(this._folderLookupType == FolderLookupType.Folder)
			{
				//lookup local pbg
				if(this.rdoNickName.CheckedItem != null)
				{
					DisplaySearchLocalPBG(PhonebookSearchType.NickName);
				}
				else if(this.rdoName.CheckedItem != null)
				{
					DisplaySearchLocalPBG(PhonebookSearchType.Name);
				}
				else if(this.rdoCompany.CheckedItem != null)
				{
					DisplaySearchLocalPBG(PhonebookSearchType.Business);
				}
			}
			else if (this._folderLookupType == FolderLookupType.Folder_User)
			{
				DisplaySearchSystemPhonebook(PhonebookSearchType.NickName);
			}

			UpdateRecipientSearchBanner();
			UpdateControls();
			this.SelectAll();
		}

		private void DisplaySearchLocalPBG(PhonebookSearchType searchType)
		{
			// Clearing first keeps each contact's index equal to the key DisplaySearchResult gives
			// its row.
			_contactsToAdd.Clear();

			AddressContact [] results  = this._phoneBookGroupBC.Search(searchType,this.txtSearchString.Text, this._workingPBGroup);
			this._contactsToAdd.AddRange(results);
			
			DisplaySearchResult(searchType);
		}

		private void DisplaySearchSystemPhonebook(PhonebookSearchType searchType)
		{
			_contactsToAdd.Clear();

			// The system search takes only the text; searchType here only affects how
			// DisplaySearchResult formats each row.
			AddressContact [] results = _addressContactBC.Search(this.txtSearchString.Text);
			
			this._contactsToAdd.AddRange(results);

			DisplaySearchResult(searchType);
		}

		private void DisplaySearchResult(PhonebookSearchType searchType)
		{
			this.lvSearchResults.Items.Clear();

			for(int i=0; i < this._contactsToAdd.Count; i++)
			{
				//Build display message (string) from query result
				string displayMessage = this._phoneBookGroupBC.BuildQueryResultString(searchType, this._contactsToAdd[i]);														
				// The key is the contact's position as a string, so the third contact gets key
				// "2", which AddQueryResultsToRecipients turns back into an index.
				this.lvSearchResults.Items.Add(i.ToString(), displayMessage);
			}			
		}

		private void AddQueryResultsToRecipients()
		{
			foreach(UltraListViewItem selectedItem in lvSearchResults.SelectedItems)
			{
				// This relies on the rows still matching _contactsToAdd from the last
				// DisplaySearchResult call.
				_recipients.Add(this._contactsToAdd[Convert.ToInt32(selectedItem.Key)]);
			}	
		}
	
		private void AllowPhoneBookMaintenance()
		{
			//only allow phonebook maintenance when Folder is used
			if(this._folderLookupType == FolderLookupType.Folder)
			{
				this.btnPhonebooks.Enabled = true;
			}
			else
			{
				this.btnPhonebooks.Enabled = false;
			}
		}

		private void UpdateRecipientSearchBanner()
		{
			if(this._folderLookupType == FolderLookupType.Folder)
			{
				//lookup local pbg
				if(string.IsNullOrEmpty(this.txtSearchString.Text))
				{
					// The count is the number of rows shown; empty search text selects the
					// "recipients" message, and any text selects the "matches" message.
					this.lbNoMatches.Text = String.Format(MessageFactory.GetString("PhoneBookGroup_NumberPhonebookRecipients"), this.lvSearchResults.Items.Count);
				}
				else
				{
					this.lbNoMatches.Text = String.Format(MessageFactory.GetString("PhoneBookGroup_NumberPhonebookMatchs"), this.lvSearchResults.Items.Count);
				}
				
			}
			else if (this._folderLookupType == FolderLookupType.Folder_User)
			{
				if(string.IsNullOrEmpty(this.txtSearchString.Text))
				{
					this.lbNoMatches.Text = String.Format(MessageFactory.GetString("PhoneBookGroup_NumberSystemRecipients"), this.lvSearchResults.Items.Count);
				}
				else
				{
					this.lbNoMatches.Text = String.Format(MessageFactory.GetString("PhoneBookGroup_NumberSystemMatchs"), this.lvSearchResults.Items.Count);
				}
			}
		}

		private void UpdateControls()
		{
			//Query controls
			if(this.lvSearchResults.Items.Count > 0)
			{
				// Select All and Add are enabled only when there is at least one row.
				this.btnSelectAll.Enabled = true;
				this.btnAddToRecips.Enabled = true;
			}
			else
			{
				this.btnSelectAll.Enabled = false;
				this.btnAddToRecips.Enabled = false;				
			}
			
			
			//Query controls
			if(this._folderLookupType == FolderLookupType.Folder)
			{
				this.cbDataSource.SelectedIndex = 0;
				this.rdoName.Enabled = true;
				this.rdoCompany.Enabled = true;
			}
			else if(this._folderLookupType == FolderLookupType.Folder_User)
			{
				// System mode forces the nickname option and disables Name and Company, matching
				// ResolveQuery's nickname-only search there.
				this.cbDataSource.SelectedIndex = 1;
				this.rdoNickName.CheckedIndex = 0;
				this.rdoName.Enabled = false;
				this.rdoCompany.Enabled = false;
			}
		}

		private void SelectAll()
		{
			// The rows are gathered into an array so they can all be added to the selection in one
			// AddRange call.
			List<UltraListViewItem> items = new List<UltraListViewItem>();
			foreach(UltraListViewItem item in this.lvSearchResults.Items)
			{
				items.Add(item);
			}
			this.lvSearchResults.SelectedItems.AddRange(items.ToArray());
		}

		private void PhoneBookResolveView_KeyUp(object sender, KeyEventArgs e)
		{
			// KeyPreview is set on the form, so F1 or F2 pressed in any child control reaches this
			// handler, which passes the key name to the help lookup and marks the key handled.
			if (e.KeyCode == Keys.F1 || e.KeyCode == Keys.F2)
			{
				string key = e.KeyCode.ToString();
				SyriRia.HelpFile.GetHelp(this, "14", "", key);
				e.Handled = true;
				return;
			}
		}	
		#endregion

		#region Windows Form Designer generated code
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (this.components != null)
				{
					this.components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		#region InitializeComponent
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PhoneBookResolveView));
			
			this.lbDataSource = new Infragistics.Win.Misc.UltraLabel();
			this.gbSearch = new Infragistics.Win.Misc.UltraGroupBox();
			this.rdoName = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
			this.rdoCompany = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
			this.rdoNickName = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
			this.lbSearchCriteria = new Infragistics.Win.Misc.UltraLabel();
			this.btnFind = new Infragistics.Win.Misc.UltraButton();
			this.txtSearchString = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.lbNoMatches = new Infragistics.Win.Misc.UltraLabel();
			this.btnSelectAll = new Infragistics.Win.Misc.UltraButton();
			this.btnPhonebooks = new Infragistics.Win.Misc.UltraButton();
			this.btnAddToRecips = new Infragistics.Win.Misc.UltraButton();
			this.btnCancel = new Infragistics.Win.Misc.UltraButton();
			this.cbDataSource = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
			this.lvSearchResults = new Infragistics.Win.UltraWinListView.UltraListView();
			((System.ComponentModel.ISupportInitialize)(this.gbSearch)).BeginInit();
			this.gbSearch.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.rdoName)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.rdoCompany)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.rdoNickName)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtSearchString)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.cbDataSource)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.lvSearchResults)).BeginInit();
			this.SuspendLayout();
			
			// 
			// lbDataSource
			// 
			appearance2.TextVAlignAsString = "Middle";
			this.lbDataSource.Appearance = appearance2;
			this.lbDataSource.Location = new System.Drawing.Point(12, 11);
			this.lbDataSource.Name = "lbDataSource";
			this.lbDataSource.Size = new System.Drawing.Size(119, 23);
			this.lbDataSource.TabIndex = 1;
			this.lbDataSource.Text = "Data Source";
			// 
			// gbSearch
			// 
			this.gbSearch.Controls.Add(this.rdoName);
			this.gbSearch.Controls.Add(this.rdoCompany);
			this.gbSearch.Controls.Add(this.rdoNickName);
			this.gbSearch.Controls.Add(this.lbSearchCriteria);
			this.gbSearch.Controls.Add(this.btnFind);
			this.gbSearch.Controls.Add(this.txtSearchString);
			this.gbSearch.Location = new System.Drawing.Point(13, 37);
			this.gbSearch.Name = "gbSearch";
			this.gbSearch.Size = new System.Drawing.Size(569, 116);
			this.gbSearch.TabIndex = 3;
			this.gbSearch.Text = "Search";
			// 
			// rdoName
			// 
			this.rdoName.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
			valueListItem1.DataValue = false;
			valueListItem1.DisplayText = "Name";
			this.rdoName.Items.AddRange(new Infragistics.Win.ValueListItem[] {
																				 valueListItem1});
			this.rdoName.ItemSpacingHorizontal = 20;
			this.rdoName.Location = new System.Drawing.Point(268, 79);
			this.rdoName.Name = "rdoName";
			this.rdoName.Size = new System.Drawing.Size(71, 23);
			this.rdoName.TabIndex = 4;
			this.rdoName.ValueChanged += new System.EventHandler(this.rdoName_ValueChanged);
			//
			// rdoCompany
			//
			this.rdoCompany.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
			valueListItem2.DataValue = false;
			valueListItem2.DisplayText = "Company";
			this.rdoCompany.Items.AddRange(new Infragistics.Win.ValueListItem[] {
																				 valueListItem2});
			this.rdoCompany.ItemSpacingHorizontal = 20;
			this.rdoCompany.Location = new System.Drawing.Point(343, 79);
			this.rdoCompany.Name = "rdoCompany";
			this.rdoCompany.Size = new System.Drawing.Size(79, 23);
			this.rdoCompany.TabIndex = 5;
			this.rdoCompany.ValueChanged += new System.EventHandler(this.rdoCompany_ValueChanged);
			// 
			// rdoNickName
			// 
			this.rdoNickName.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
			valueListItem3.DataValue = false;
			valueListItem3.DisplayText = "NickName";
			this.rdoNickName.Items.AddRange(new Infragistics.Win.ValueListItem[] {
																					 valueListItem3});
			this.rdoNickName.ItemSpacingHorizontal = 20;
			this.rdoNickName.Location = new System.Drawing.Point(174, 79);
			this.rdoNickName.Name = "rdoNickName";
			this.rdoNickName.Size = new System.Drawing.Size(88, 23);
			this.rdoNickName.TabIndex = 3;
			this.rdoNickName.ValueChanged += new System.EventHandler(this.rdoNickName_ValueChanged);
			// 
			// lbSearchCriteria
			// 
			this.lbSearchCriteria.Location = new System.Drawing.Point(18, 79);
			this.lbSearchCriteria.Name = "lbSearchCriteria";
			this.lbSearchCriteria.Size = new System.Drawing.Size(145, 23);
			this.lbSearchCriteria.TabIndex = 2;
			this.lbSearchCriteria.Text = "Search Criteria";
			// 
			// btnFind
			// 
			this.btnFind.Location = new System.Drawing.Point(380, 34);
			this.btnFind.Name = "btnFind";
			this.btnFind.Size = new System.Drawing.Size(75, 23);
			this.btnFind.TabIndex = 1;
			this.btnFind.Text = "Find";
			this.btnFind.Click += new System.EventHandler(this.btnFind_Click);
			// 
			// txtSearchString
			// 
			this.txtSearchString.Location = new System.Drawing.Point(18, 35);
			this.txtSearchString.Name = "txtSearchString";
			this.txtSearchString.Size = new System.Drawing.Size(355, 21);
			this.txtSearchString.TabIndex = 0;
			// 
			// lbNoMatches
			// 
			this.lbNoMatches.Location = new System.Drawing.Point(12, 160);
			this.lbNoMatches.Name = "lbNoMatches";
			this.lbNoMatches.Size = new System.Drawing.Size(570, 23);
			this.lbNoMatches.TabIndex = 4;
			this.lbNoMatches.Text = "lbNoMatches";
			// 
			// btnSelectAll
			// 
			this.btnSelectAll.Location = new System.Drawing.Point(13, 332);
			this.btnSelectAll.Name = "btnSelectAll";
			this.btnSelectAll.Size = new System.Drawing.Size(75, 23);
			this.btnSelectAll.TabIndex = 6;
			this.btnSelectAll.Text = "Select All";
			this.btnSelectAll.Click += new System.EventHandler(this.btnSelectAll_Click);
			// 
			// btnPhonebooks
			// 
			this.btnPhonebooks.Location = new System.Drawing.Point(253, 332);
			this.btnPhonebooks.Name = "btnPhonebooks";
			this.btnPhonebooks.Size = new System.Drawing.Size(89, 23);
			this.btnPhonebooks.TabIndex = 7;
			this.btnPhonebooks.Text = "Phonebooks";
			this.btnPhonebooks.Click += new System.EventHandler(this.btnPhonebooks_Click);
			// 
			// btnAddToRecips
			// 
			this.btnAddToRecips.Location = new System.Drawing.Point(426, 332);
			this.btnAddToRecips.Name = "btnAddToRecips";
			this.btnAddToRecips.Size = new System.Drawing.Size(75, 23);
			this.btnAddToRecips.TabIndex = 8;
			this.btnAddToRecips.Text = "Add";
			this.btnAddToRecips.Click += new System.EventHandler(this.btnAddToRecips_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Location = new System.Drawing.Point(507, 332);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(75, 23);
			this.btnCancel.TabIndex = 9;
			this.btnCancel.Text = "Cancel";
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// cbDataSource
			// 
			appearance3.BackColor = System.Drawing.SystemColors.Window;
			this.cbDataSource.Appearance = appearance3;
			this.cbDataSource.BackColor = System.Drawing.SystemColors.Window;
			this.cbDataSource.DisplayMember = "";
			this.cbDataSource.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown;
			this.cbDataSource.Location = new System.Drawing.Point(138, 11);
			this.cbDataSource.Name = "cbDataSource";
			this.cbDataSource.Size = new System.Drawing.Size(444, 21);
			this.cbDataSource.TabIndex = 10;
			this.cbDataSource.SelectionChanged += new System.EventHandler(this.cbDataSource_SelectionChanged);
			// 
			// lvSearchResults
			// 
			this.lvSearchResults.ItemSettings.HideSelection = false;
			this.lvSearchResults.Location = new System.Drawing.Point(13, 178);
			this.lvSearchResults.Name = "lvSearchResults";
			this.lvSearchResults.Size = new System.Drawing.Size(569, 146);
			this.lvSearchResults.TabIndex = 11;
			this.lvSearchResults.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List;
			this.lvSearchResults.ViewSettingsList.ImageSize = new System.Drawing.Size(0, 0);
			this.lvSearchResults.ViewSettingsList.MultiColumn = false;
			// 
			// PhoneBookResolveView
			// 
			this.AcceptButton = this.btnAddToRecips;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(594, 362);
			this.Controls.Add(this.lvSearchResults);
			this.Controls.Add(this.cbDataSource);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnAddToRecips);
			this.Controls.Add(this.btnPhonebooks);
			this.Controls.Add(this.btnSelectAll);
			this.Controls.Add(this.lbNoMatches);
			this.Controls.Add(this.gbSearch);
			this.Controls.Add(this.lbDataSource);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.KeyPreview = true;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "PhoneBookResolveView";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Resolve Address";
			this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.PhoneBookResolveView_KeyUp);
			
			((System.ComponentModel.ISupportInitialize)(this.gbSearch)).EndInit();
			this.gbSearch.ResumeLayout(false);
			this.gbSearch.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.rdoName)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.rdoCompany)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.rdoNickName)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtSearchString)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.cbDataSource)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.lvSearchResults)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion
		#endregion

		#region Variables declaration
		///<summary>
		///Required variables
		///</summary>
		private Infragistics.Win.Misc.UltraLabel lbDataSource;
		private Infragistics.Win.Misc.UltraGroupBox gbSearch;
		private Infragistics.Win.Misc.UltraButton btnFind;

		private Infragistics.Win.UltraWinEditors.UltraOptionSet rdoNickName;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor txtSearchString;
		private Infragistics.Win.Misc.UltraLabel lbSearchCriteria;
		private Infragistics.Win.Misc.UltraLabel lbNoMatches;
		private Infragistics.Win.Misc.UltraButton btnSelectAll;
		private Infragistics.Win.Misc.UltraButton btnPhonebooks;
		private Infragistics.Win.Misc.UltraButton btnAddToRecips;
		private Infragistics.Win.Misc.UltraButton btnCancel;
		private Infragistics.Win.UltraWinEditors.UltraComboEditor cbDataSource;
		private Infragistics.Win.UltraWinListView.UltraListView lvSearchResults;
		private Infragistics.Win.UltraWinEditors.UltraOptionSet rdoName;
		private Infragistics.Win.UltraWinEditors.UltraOptionSet rdoCompany;

		PhoneBookGroupBC _phoneBookGroupBC;	
		AddressContactBC _addressContactBC;
		/// <summary>
		/// The phonebook group searched in Folder mode; a selection made in the phonebook view
		/// replaces it.
		/// </summary>
		PhoneBookGroup _workingPBGroup;
		/// <summary>
		/// The current lookup mode; after the constructor only Folder or Folder_User is set here,
		/// and ResolveQuery, the banner and UpdateControls all branch on it.
		/// </summary>
		FolderLookupType _folderLookupType;

		/// <summary>
		/// The results of the last search, where each contact's index is its list row key.
		/// </summary>
		List <AddressContact> _contactsToAdd;
		/// <summary>
		/// The contacts picked with Add, which are passed to OnUpdateRecipients subscribers.
		/// </summary>
		List <AddressContact> _recipients;

		private System.ComponentModel.IContainer components;

		#endregion
	}
}
