// Stand-in for Infragistics.Win.UltraWinEditors numeric, currency, date, check, option-set and picture editors, built on the matching Windows Forms controls.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    public partial class UltraNumericEditor : NumericUpDown
    {
        private bool isNull;

        public UltraNumericEditor() { Minimum = int.MinValue; Maximum = int.MaxValue; }

        /// <summary>The number, with the typed text taken in first; DBNull when Nullable and empty.</summary>
        public new object Value
        {
            get { if (UserEdit) ValidateEditText(); return Nullable && (isNull || Text.Trim().Length == 0) ? (object)DBNull.Value : DecimalPlaces == 0 ? (object)(int)base.Value : base.Value; }
            set
            {
                isNull = value == null || value == DBNull.Value || value.ToString().Trim().Length == 0;
                if (isNull) Text = "";
                else base.Value = Math.Max(Minimum, Math.Min(Maximum, Convert.ToDecimal(value)));
            }
        }

        public object MinValue { get { return Minimum; } set { Minimum = Convert.ToDecimal(value); } }
        public object MaxValue { get { return Maximum; } set { Maximum = Convert.ToDecimal(value); } }
        public bool Nullable { get; set; }
        public string NullText { get; set; }
        public char PromptChar { get; set; }
        public string MaskInput { get; set; }
        public ButtonDisplayStyle SpinButtonDisplayStyle { get; set; }
        public UltraWinMaskedEdit.MaskedEditTabNavigation TabNavigation { get; set; }
        public bool IsInEditMode { get { return Focused; } }
        public Appearance Appearance { get; set; } = new Appearance();

        /// <summary>Raised when the number changes.</summary>
        public event EventHandler ValueChanged;

        protected override void OnValueChanged(EventArgs e) { isNull = false; base.OnValueChanged(e); if (ValueChanged != null) ValueChanged(this, e); }
        // Mono's UpDownBase keeps ChangingText set when the text it writes is already shown (0 over 0), and then
        // takes the user's next edit for its own: it is cleared here, as the Text setter does on .NET.
        protected override void UpdateEditText() { if (isNull) Text = ""; else { base.UpdateEditText(); ChangingText = false; } }
        protected override void ValidateEditText() { if (Text.Trim().Length > 0) { isNull = false; base.ValidateEditText(); } else if (Nullable) isNull = true; else base.ValidateEditText(); }

        /// <summary>ExitEditMode commits the typed text to the value.</summary>
        public bool PerformAction(UltraWinMaskedEdit.MaskedEditAction action, bool shift, bool control)
        {
            if (action == UltraWinMaskedEdit.MaskedEditAction.ExitEditMode && Text.Trim().Length > 0) ValidateEditText();
            return true;
        }
    }

    public partial class UltraCurrencyEditor : NumericUpDown
    {
        public UltraCurrencyEditor() { DecimalPlaces = 2; ThousandsSeparator = true; Minimum = decimal.MinValue; Maximum = decimal.MaxValue; }

        public object MinValue { get { return Minimum; } set { Minimum = Convert.ToDecimal(value); } }
        public object MaxValue { get { return Maximum; } set { Maximum = Convert.ToDecimal(value); } }
        public string MaskInput { get; set; }
        public char PromptChar { get; set; }
        public bool AlwaysInEditMode { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();
    }

    public partial class UltraDateTimeEditor : DateTimePicker, ISupportInitialize
    {
        private bool isNull;

        /// <summary>The date, or null when cleared.</summary>
        public new object Value
        {
            get { return isNull ? null : (object)base.Value; }
            set { isNull = value == null || value == DBNull.Value; if (!isNull) DateTime = Convert.ToDateTime(value); }
        }

        /// <summary>The date, kept inside the range the picker can show.</summary>
        public DateTime DateTime
        {
            get { return base.Value; }
            set { base.Value = value < MinDate ? MinDate : value > MaxDate ? MaxDate : value; }
        }

        public string MaskInput { get; set; }
        public char PromptChar { get; set; }
        public bool SpinWrap { get; set; }
        public ButtonDisplayStyle SpinButtonDisplayStyle { get; set; }
        public ButtonDisplayStyle DropDownButtonDisplayStyle { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();

        protected override void OnValueChanged(EventArgs e) { isNull = false; base.OnValueChanged(e); }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    public partial class UltraCheckEditor : CheckBox, ISupportInitialize
    {
        private Appearance appearance;

        public Appearance Appearance { get { return appearance ?? (appearance = new Appearance()); } set { appearance = value; } }
        public bool UseAppStyling { get; set; } = true;

        /// <summary>Raised when Checked changes.</summary>
        public event EventHandler CheckedValueChanged;

        protected override void OnCheckedChanged(EventArgs e) { base.OnCheckedChanged(e); if (CheckedValueChanged != null) CheckedValueChanged(this, e); }
        protected override void OnCreateControl() { base.OnCreateControl(); if (appearance != null) appearance.ApplyTo(this); }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    /// <summary>A group of radio buttons, one per item.</summary>
    public partial class UltraOptionSet : Control, ISupportInitialize
    {
        private readonly ValueList valueList = new ValueList();
        private int checkedIndex = -1;
        private bool syncing;

        public UltraOptionSet()
        {
            valueList.ValueListItems.Changed += delegate { BuildButtons(); };
        }

        public ValueListItemsCollection Items { get { return valueList.ValueListItems; } }
        public Appearance Appearance { get; set; } = new Appearance();
        public UIElementBorderStyle BorderStyle { get; set; }
        public int ItemSpacingVertical { get; set; }
        public int ItemSpacingHorizontal { get; set; }
        public bool UseAppStyling { get; set; } = true;

        public int CheckedIndex
        {
            get { return checkedIndex; }
            set
            {
                // The designer may set the index before it adds the items; it is kept and applied then.
                if (value < -1) value = -1;
                if (value == checkedIndex) return;
                checkedIndex = value;
                syncing = true;
                for (int i = 0; i < Controls.Count; i++) ((RadioButton)Controls[i]).Checked = i == value;
                syncing = false;
                OnValueChanged(EventArgs.Empty);
                OnTextChanged(EventArgs.Empty);
            }
        }

        /// <summary>The checked item's display text.</summary>
        public override string Text { get { return CheckedItem == null ? base.Text : CheckedItem.DisplayText; } set { base.Text = value; } }

        public ValueListItem CheckedItem
        {
            get { return checkedIndex >= 0 && checkedIndex < Items.Count ? Items[checkedIndex] : null; }
            set { CheckedIndex = value == null ? -1 : Items.IndexOf(value); }
        }

        public object Value
        {
            get { return CheckedItem == null ? null : CheckedItem.DataValue; }
            set { ValueListItem item = Items.FindByValue(value); CheckedIndex = item == null ? -1 : Items.IndexOf(item); }
        }

        /// <summary>Raised when the checked item changes.</summary>
        public event EventHandler ValueChanged;

        protected virtual void OnValueChanged(EventArgs e) { if (ValueChanged != null) ValueChanged(this, e); }

        private void BuildButtons()
        {
            SuspendLayout();
            Controls.Clear();
            for (int i = 0; i < Items.Count; i++)
            {
                RadioButton rb = new ItemButton { Text = Items[i].DisplayText, AutoSize = true, Checked = i == checkedIndex, Tag = i };
                rb.CheckedChanged += delegate(object s, EventArgs e) { RadioButton r = (RadioButton)s; if (!syncing && r.Checked) CheckedIndex = (int)r.Tag; };
                rb.KeyPress += delegate(object s, KeyPressEventArgs e) { OnKeyPress(e); };
                Controls.Add(rb);
            }
            ResumeLayout(true);
        }

        /// <summary>An item's radio button. A click raises the set's Click while the set is as it was, and then checks
        /// the item unless the Click handlers have set the set. The mouse press before it only focuses the button
        /// (Mono checks a radio button that gets the focus while none beside it is checked).</summary>
        private sealed class ItemButton : RadioButton
        {
            protected override void WndProc(ref Message m)
            {
                if (m.Msg != 0x201) { base.WndProc(ref m); return; }  // WM_LBUTTONDOWN
                AutoCheck = false;
                base.WndProc(ref m);
                AutoCheck = true;
            }

            protected override void OnClick(EventArgs e)
            {
                UltraOptionSet set = (UltraOptionSet)Parent;
                int index = set.CheckedIndex;
                set.OnClick(e);
                if (set.CheckedIndex == index) base.OnClick(e);
            }
        }

        /// <summary>Items go one under the other, or side by side when the set is too low for that.</summary>
        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            int n = Controls.Count;
            if (n == 0) return;
            int rowHeight = Controls[0].PreferredSize.Height;
            bool vertical = n * rowHeight + (n - 1) * ItemSpacingVertical <= Height || Height >= 2 * rowHeight;
            int x = 2, y = 2;
            foreach (Control c in Controls)
            {
                c.Location = new Point(x, y);
                if (vertical) y += c.PreferredSize.Height + ItemSpacingVertical;
                else x += c.PreferredSize.Width + Math.Max(ItemSpacingHorizontal, 6);
            }
        }

        protected override void OnEnabledChanged(EventArgs e) { base.OnEnabledChanged(e); foreach (Control c in Controls) c.Enabled = Enabled; }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    public partial class UltraPictureBox : PictureBox
    {
        private object image, defaultImage;

        /// <summary>The image shown; DefaultImage when none is set.</summary>
        public new object Image { get { return image; } set { image = value; base.Image = (value as Image) ?? (defaultImage as Image); } }
        public object DefaultImage { get { return defaultImage; } set { defaultImage = value; if (image == null) base.Image = value as Image; } }
        public Color BorderShadowColor { get; set; }
        public Color ImageTransparentColor { get; set; }
        public new UIElementBorderStyle BorderStyle
        {
            get { return borderStyle; }
            set { borderStyle = value; base.BorderStyle = value == UIElementBorderStyle.None || value == UIElementBorderStyle.Default ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.FixedSingle; }
        }
        private UIElementBorderStyle borderStyle;
        public Appearance Appearance { get; set; } = new Appearance();
        public bool UseAppStyling { get; set; } = true;
    }
}
