// Stand-in for Infragistics.Win.UltraWinEditors text and combo editors: a TextBox and a ComboBox that hold ValueListItems.
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    public partial class UltraTextEditor : TextBox, ISupportInitialize
    {
        private Appearance appearance;

        public Appearance Appearance { get { return appearance ?? (appearance = new Appearance()); } set { appearance = value; if (IsHandleCreated) value.ApplyTo(this); } }
        public object Value { get { return Text; } set { Text = value == null || value == DBNull.Value ? "" : value.ToString(); } }
        public ScrollBars Scrollbars { get { return ScrollBars; } set { ScrollBars = value; } }
        /// <summary>
        /// AlwaysInEditMode is only stored in this stub and has no effect on the control, unlike
        /// Infragistics, where it keeps the editor in edit mode.
        /// </summary>
        public bool AlwaysInEditMode { get; set; }
        public bool UseAppStyling { get; set; } = true;
        /// <summary>
        /// BorderStyle is only stored here and never changes how the border is drawn, unlike
        /// Infragistics, where it sets the editor's border style.
        /// </summary>
        public UIElementBorderStyle BorderStyle { get; set; }

        /// <summary>Raised with TextChanged: the value is the text.</summary>
        public event EventHandler ValueChanged;

        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); if (ValueChanged != null) ValueChanged(this, e); }
        protected override void OnCreateControl() { base.OnCreateControl(); if (appearance != null) appearance.ApplyTo(this); }

        /// <summary>
        /// BeginUpdate and EndUpdate do nothing in this stub, so painting goes on between them,
        /// unlike Infragistics, where BeginUpdate holds off painting until EndUpdate is called.
        /// </summary>
        public void BeginUpdate() { }
        public void EndUpdate() { }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public partial class UltraComboEditor : ComboBox, ISupportInitialize
    {
        private readonly ValueList valueList = new ValueList();
        private Appearance appearance;
        private DropDownStyle dropDownStyle;
        private object dataSource;
        private string displayMember = "", valueMember = "";
        private object lastValue;

        public UltraComboEditor()
        {
            valueList.ValueListItems.Changed += delegate { SyncItems(); };
            base.DropDownStyle = ComboBoxStyle.DropDown;
        }

        public new ValueListItemsCollection Items { get { return valueList.ValueListItems; } }
        public ValueList ValueList { get { return valueList; } }
        public Appearance Appearance { get { return appearance ?? (appearance = new Appearance()); } set { appearance = value; if (IsHandleCreated) value.ApplyTo(this); } }
        /// <summary>
        /// DropDownButtonDisplayStyle and AutoCompleteMode are only stored in this stub and change
        /// neither the drop-down button nor text completion, unlike Infragistics, where they set
        /// both.
        /// </summary>
        public ButtonDisplayStyle DropDownButtonDisplayStyle { get; set; }
        public AutoCompleteMode AutoCompleteMode { get; set; }
        public bool UseAppStyling { get; set; } = true;
        public UIElementBorderStyle BorderStyle { get; set; }

        public new DropDownStyle DropDownStyle
        {
            get { return dropDownStyle; }
            set { dropDownStyle = value; base.DropDownStyle = value == DropDownStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown; }
        }

        public new ValueListItem SelectedItem
        {
            get { return base.SelectedItem as ValueListItem; }
            set { SelectedIndex = value == null ? -1 : Items.IndexOf(value); }
        }

        /// <summary>The DataValue of the selected item; the typed text when nothing fits in a DropDown editor.</summary>
        public object Value
        {
            get
            {
                ValueListItem item = SelectedItem;
                if (item != null) return item.DataValue;
                return base.DropDownStyle == ComboBoxStyle.DropDownList || Text.Length == 0 ? null : Text;
            }
            set
            {
                ValueListItem item = value == null ? null : Items.FindByValue(value);
                if (item != null) SelectedIndex = Items.IndexOf(item);
                else { SelectedIndex = -1; if (base.DropDownStyle != ComboBoxStyle.DropDownList) Text = value == null ? "" : value.ToString(); }
            }
        }

        public new object DataSource { get { return dataSource; } set { dataSource = value; DataBind(); } }
        public new string DisplayMember { get { return displayMember; } set { displayMember = value ?? ""; if (dataSource != null) DataBind(); } }
        public new string ValueMember { get { return valueMember; } set { valueMember = value ?? ""; if (dataSource != null) DataBind(); } }

        /// <summary>Fills the items from the DataSource rows: DisplayMember gives the text, ValueMember the value.</summary>
        public void DataBind()
        {
            Items.Clear();
            IList list = dataSource == null ? null : ListBindingHelper.GetList(dataSource) as IList;
            if (list == null) return;
            PropertyDescriptorCollection props = ListBindingHelper.GetListItemProperties(list);
            PropertyDescriptor display = displayMember.Length > 0 ? props.Find(displayMember, true) : null;
            PropertyDescriptor val = valueMember.Length > 0 ? props.Find(valueMember, true) : null;
            for (int i = 0; i < list.Count; i++)
            {
                object row = list[i];
                object v = val != null ? val.GetValue(row) : row;
                object d = display != null ? display.GetValue(row) : (val != null ? v : row);
                Items.Add(new ValueListItem(v, Convert.ToString(d)) { ListObject = row, ListIndex = i });
            }
        }

        /// <summary>Raised when the selected item changes.</summary>
        public event EventHandler SelectionChanged;
        /// <summary>Raised when Value changes, by selection or typing.</summary>
        public event EventHandler ValueChanged;

        private void SyncItems()
        {
            object selected = base.SelectedItem;
            base.BeginUpdate();
            base.Items.Clear();
            foreach (ValueListItem item in valueList.ValueListItems) base.Items.Add(item);
            base.EndUpdate();
            if (selected != null && base.Items.Contains(selected)) base.SelectedItem = selected;
        }

        private void CheckValueChanged(EventArgs e)
        {
            object v = Value;
            if (Equals(v, lastValue)) return;
            lastValue = v;
            if (ValueChanged != null) ValueChanged(this, e);
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            if (SelectionChanged != null) SelectionChanged(this, e);
            CheckValueChanged(e);
        }

        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); CheckValueChanged(e); }
        protected override void OnCreateControl() { base.OnCreateControl(); if (appearance != null) appearance.ApplyTo(this); }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }
}
