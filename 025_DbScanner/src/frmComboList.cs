/*
 * Edits a list of dropdown items, each with a text value, a default flag and an integer Order, in
 * a grid. The caller sets ItemList before the form loads, and Load binds that same list to the
 * grid sorted by the hidden Order column. The Add, Remove, Up and Down buttons change the shared
 * list and its Order values in place, while m_selectedItem follows the active row so that the
 * handlers know which item to act on. Ticking IsDefault clears the flag on every other item, and
 * an edit that duplicates another item's Value is reverted. The buttons keep Order contiguous from
 * 0 to Count-1, which GetBySortOrder and the move bounds depend on.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using Infragistics.Shared;
using Infragistics.Win.UltraWinGrid;

using ZALBEREN.Globalization;
using ZALBEREN.Infrastructure.Common.MessageBoxEx;

using DbScanner.BusinessEntities;


namespace DbScanner
{
	public partial class frmComboList : Form
	{
		public frmComboList()
		{
			InitializeComponent();

			UIFactory.Instance.AddForm(this);
		}

		#region Private Properties
		List<DropdownItem> m_ItemList;
		DropdownItem m_selectedItem;
		#endregion Private Properties

		public List<DropdownItem> ItemList
		{
			get
			{
				return m_ItemList;
			}
			set
			{
				m_ItemList = value;
			}
		}

		/// <summary>
		/// The getter returns the first item flagged as default, or null when the list is null or
		/// nothing is flagged. The setter matches by Value, so every item with that text gets the
		/// flag and all others lose it.
		/// </summary>
		public DropdownItem DefaultValue
		{
			get
			{
				if(ItemList != null)
				{
					foreach(DropdownItem item in ItemList)
					{
						if(item.IsDefault)
						{
							return item;
						}
					}
				}
				return null;
			}
			set
			{
				if(ItemList != null)
				{
					foreach(DropdownItem item in ItemList)
					{
						if(item.Value == value.Value)
						{
							item.IsDefault = true;
						}
						else
						{
							item.IsDefault = false;								
						}
					}						
				}
			}
		}

		#region Event Handler
		
		private void frmComboList_Load(object sender, EventArgs e)
		{
			BindItemList();
		}

		private void btnAdd_Click(object sender, EventArgs e)
		{
			DropdownItem item = new DropdownItem();
			// The suffix is the count before adding, so with 5 items the new one is "New Item 5"
			// with Order 5, which keeps Order contiguous.
			item.Value = MessageFactory.GetString("New Item", "New Item") + " " + m_ItemList.Count().ToString();
			item.IsDefault = false;
			item.Order = m_ItemList.Count();
			m_ItemList.Add(item);
			// The grid is bound to a plain List, which raises no change events, so the rows are
			// reloaded by hand after each change to the list.
			gvItemList.Rows.Refresh(RefreshRow.ReloadData);
			gvItemList.ActiveRow = gvItemList.Rows[gvItemList.Rows.Count - 1];
		}	

		private void btnRemove_Click(object sender, EventArgs e)
		{	
			if(m_selectedItem != null)
			{
				m_ItemList.Remove(m_selectedItem);
				// Items after the removed position move down by one, closing the gap.
				AdjustOrderAfterRemove(m_selectedItem.Order);
				gvItemList.Rows.Refresh(RefreshRow.ReloadData);
				if(m_ItemList.Count > 0)
				{
					// The removed item still holds its old Order. Removing Order 1 from 4 items
					// leaves 3; since 1 < 2, row 1 becomes active, and otherwise the last row
					// does.
					if(m_selectedItem.Order < m_ItemList.Count - 1)
					{
						gvItemList.ActiveRow = gvItemList.Rows[m_selectedItem.Order];
					}
					else
					{
						gvItemList.ActiveRow = gvItemList.Rows[m_ItemList.Count - 1];
					}					
					m_selectedItem = gvItemList.ActiveRow.ListObject as DropdownItem;					
				}
				else
				{
					m_selectedItem = null;
				}		
			}			
		}

		private void btnUp_Click(object sender, EventArgs e)
		{		
			if(m_selectedItem != null)
			{
				if(m_selectedItem.Order == 0)
					return;				
				// Swaps Order with the neighbour: a selected item at 3 goes to 2 and the item at 2
				// goes to 3.
				DropdownItem item = GetBySortOrder(m_selectedItem.Order - 1);
				item.Order = m_selectedItem.Order;
				m_selectedItem.Order = item.Order - 1;			
			}		
			// Setting the indicator again re-sorts the rows by the changed Order values.
			gvItemList.DisplayLayout.Bands[0].Columns["Order"].SortIndicator = SortIndicator.Ascending;
		}

		private void btnDown_Click(object sender, EventArgs e)
		{
			if(m_selectedItem != null)
			{
				if(m_selectedItem.Order == m_ItemList.Count - 1)
					return;
				DropdownItem item = GetBySortOrder(m_selectedItem.Order + 1);
				item.Order = m_selectedItem.Order;
				m_selectedItem.Order = item.Order + 1;				
			}			
			gvItemList.DisplayLayout.Bands[0].Columns["Order"].SortIndicator = SortIndicator.Ascending;
		}

		private void btnClose_Click(object sender, EventArgs e)
		{
			Close();
		}

		private void gvItemList_CellChange(object sender, CellEventArgs e)
		{			
			if(e.Cell.Column.Key == "IsDefault")
			{
				string value = e.Cell.Text;
				// Only ticking the box matches "True", so unticking leaves the other flags alone.
				if(value == "True")
				{
					foreach(DropdownItem item in m_ItemList)
					{
						item.IsDefault = false;
					}
					m_selectedItem.IsDefault = true;
					gvItemList.Refresh();
				}				
			}			
		}	

		private void gvItemList_AfterRowActivate(object sender, EventArgs e)
		{
			m_selectedItem = gvItemList.ActiveRow.ListObject as DropdownItem;
		}

		private void gvItemList_AfterCellUpdate(object sender, CellEventArgs e)
		{
			if(e.Cell.Column.Key == "Value")
			{
				if(!ValidateValueInput())
				{
					// The bound object and the cell both get the pre-edit value back.
					m_selectedItem.Value = e.Cell.OriginalValue.ToString();
					e.Cell.Value = e.Cell.OriginalValue;
					e.Cell.CancelUpdate();
				}
			}		
		}
		#endregion Event Handler

		#region Private Methods

		/// <summary>
		/// Builds five items, "Item 1" to "Item 5", with Orders 0 to 4 and the first one as
		/// default.
		/// </summary>
		private void InitItemList()
		{
			m_ItemList = new List<DropdownItem>();
			for(int i = 0; i < 5; i++)
			{
				DropdownItem item = new DropdownItem();
				item.Value = "Item " + (i + 1);
				item.IsDefault = false;
				item.Order = i;
				m_ItemList.Add(item);
			}
			m_ItemList[0].IsDefault = true;
		}

		private void BindItemList()
		{
			if(m_ItemList != null)
			{
				gvItemList.DataSource = m_ItemList;
				gvItemList.DisplayLayout.Bands[0].Columns["Order"].SortIndicator = SortIndicator.Ascending;
				gvItemList.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle;
				gvItemList.DisplayLayout.Override.SelectTypeCol = SelectType.Single;
			}
		}

		private DropdownItem GetBySortOrder(int SortOrder)
		{
			foreach(DropdownItem item in m_ItemList)
			{
				if(item.Order == SortOrder)
				{
					return item;
				}
			}
			// Returns null when no item holds that Order.
			return null;
		}

		private void AdjustOrderAfterRemove(int orderDeleted)
		{    
			foreach(DropdownItem item in m_ItemList)
			{
				if(item.Order > orderDeleted)
				{
					item.Order = item.Order - 1;
				}								
			}
		}

		private bool ValidateValueInput()
		{
			foreach(DropdownItem item in m_ItemList)
			{
				// The selected item is skipped by comparing Order rather than Value.
				if(item.Value == m_selectedItem.Value && item.Order != m_selectedItem.Order)
				{					
					MessageBoxEx.ShowErrorMessage(MessageFactory.GetString("Msg_Value_Duplicated"), Application.ProductName);				
					return false;
				}
			}
			return true;
		}

		/// <summary>
		/// When the selected item is default, clears the flag on all others; returns true in both
		/// cases.
		/// </summary>
		private bool ValidateDefaultItem()
		{
			if(!m_selectedItem.IsDefault)
				return true;
			foreach(DropdownItem item in m_ItemList)
			{
				item.IsDefault = false;
			}
			m_selectedItem.IsDefault = true;
			return true;
		}
		#endregion Private Methods
	}
}
