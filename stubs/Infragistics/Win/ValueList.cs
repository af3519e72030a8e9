// Stand-in for Infragistics.Win.ValueList and ValueListItem: a list of value/text pairs for combos, option sets and grid cells.
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Infragistics.Win
{
    /// <summary>What a grid cell or column takes as its list of choices.</summary>
    public partial interface IValueList
    {
        string GetText(object dataValue);
    }

    public partial class ValueListItem
    {
        private string displayText;

        public ValueListItem() { }
        public ValueListItem(object dataValue) { DataValue = dataValue; }
        public ValueListItem(object dataValue, string displayText) { DataValue = dataValue; this.displayText = displayText; }

        public object DataValue { get; set; }
        public string DisplayText { get { return displayText ?? (DataValue == null ? "" : DataValue.ToString()); } set { displayText = value; } }
        public object Tag { get; set; }
        public CheckState CheckState { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();
        public ValueList ValueList { get; internal set; }
        public int Index { get { return ValueList == null ? -1 : ValueList.ValueListItems.IndexOf(this); } }

        public override string ToString() { return DisplayText; }
    }

    public partial class ValueListItemsCollection : IEnumerable<ValueListItem>, IList
    {
        private readonly List<ValueListItem> items = new List<ValueListItem>();
        private readonly ValueList owner;

        public ValueListItemsCollection() { }
        public ValueListItemsCollection(ValueList owner) { this.owner = owner; }

        /// <summary>Raised after any change, so a control showing the list can refresh.</summary>
        public event System.EventHandler Changed;

        public int Count { get { return items.Count; } }
        public ValueListItem this[int index] { get { return items[index]; } }
        public ValueListItem[] All { get { return items.ToArray(); } }

        public ValueListItem Add(ValueListItem item) { Insert(items.Count, item); return item; }
        public ValueListItem Add(object dataValue) { return Add(new ValueListItem(dataValue)); }
        public ValueListItem Add(object dataValue, string displayText) { return Add(new ValueListItem(dataValue, displayText)); }
        public void AddRange(ValueListItem[] range) { foreach (ValueListItem item in range) Add(item); }
        public void Insert(int index, ValueListItem item) { item.ValueList = owner; items.Insert(index, item); OnChanged(); }
        public void Remove(ValueListItem item) { items.Remove(item); OnChanged(); }
        public void RemoveAt(int index) { items.RemoveAt(index); OnChanged(); }
        public void Clear() { items.Clear(); OnChanged(); }
        public int IndexOf(ValueListItem item) { return items.IndexOf(item); }
        public bool Contains(ValueListItem item) { return items.Contains(item); }

        /// <summary>The first item whose DataValue equals the value, or null.</summary>
        public ValueListItem FindByValue(object dataValue)
        {
            foreach (ValueListItem item in items)
                if (Equals(item.DataValue, dataValue) || (item.DataValue != null && dataValue != null && item.DataValue.ToString() == dataValue.ToString())) return item;
            return null;
        }

        private void OnChanged() { if (Changed != null) Changed(this, System.EventArgs.Empty); }

        public IEnumerator<ValueListItem> GetEnumerator() { return items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }

        object IList.this[int index] { get { return items[index]; } set { items[index] = (ValueListItem)value; OnChanged(); } }
        bool IList.IsReadOnly { get { return false; } }
        bool IList.IsFixedSize { get { return false; } }
        int IList.Add(object value) { Add((ValueListItem)value); return items.Count - 1; }
        bool IList.Contains(object value) { return items.Contains(value as ValueListItem); }
        int IList.IndexOf(object value) { return items.IndexOf(value as ValueListItem); }
        void IList.Insert(int index, object value) { Insert(index, (ValueListItem)value); }
        void IList.Remove(object value) { Remove((ValueListItem)value); }
        void ICollection.CopyTo(System.Array array, int index) { ((ICollection)items).CopyTo(array, index); }
        bool ICollection.IsSynchronized { get { return false; } }
        object ICollection.SyncRoot { get { return items; } }
    }

    public partial class ValueList : IValueList
    {
        public ValueList() { ValueListItems = new ValueListItemsCollection(this); }
        public ValueList(int contextID) : this() { }

        public string Key { get; set; }
        public object Tag { get; set; }
        public ValueListItemsCollection ValueListItems { get; private set; }
        public ValueListDisplayStyle DisplayStyle { get; set; }
        public int SelectedIndex { get; set; } = -1;
        public ValueListItem SelectedItem { get { return SelectedIndex >= 0 && SelectedIndex < ValueListItems.Count ? ValueListItems[SelectedIndex] : null; } }
        public Appearance Appearance { get; set; } = new Appearance();

        public void Reset() { ValueListItems.Clear(); SelectedIndex = -1; DisplayStyle = ValueListDisplayStyle.Default; }
        public void ResetValueListItems() { ValueListItems.Clear(); SelectedIndex = -1; }

        public ValueListItem FindByDataValue(object dataValue) { return ValueListItems.FindByValue(dataValue); }

        public string GetText(object dataValue)
        {
            ValueListItem item = FindByDataValue(dataValue);
            return item != null ? item.DisplayText : (dataValue == null ? "" : dataValue.ToString());
        }
    }
}

namespace Infragistics.Win
{
    public partial class ValueListItem
    {
        /// <summary>The data-source row the item was made from, when bound.</summary>
        public object ListObject { get; set; }
        /// <summary>The position of ListObject in the bound list; for an added item, its place in the list.</summary>
        public int ListIndex { get { return listIndex >= 0 ? listIndex : Index; } set { listIndex = value; } }
        private int listIndex = -1;
    }
}
