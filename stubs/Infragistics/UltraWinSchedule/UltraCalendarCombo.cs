// Stand-in for Infragistics.Win.UltraWinSchedule.UltraCalendarCombo: a date drop-down, built on DateTimePicker.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinSchedule
{
    public partial class UltraCalendarCombo : DateTimePicker, ISupportInitialize
    {
        private bool isNull;

        /// <summary>The date, or null when cleared.</summary>
        public new object Value
        {
            get { return isNull ? null : (object)base.Value; }
            set
            {
                isNull = value == null || value == DBNull.Value;
                if (!isNull) { DateTime d = Convert.ToDateTime(value); base.Value = d < MinDate ? MinDate : d > MaxDate ? MaxDate : d; }
            }
        }

        public List<CalendarCombo.DateButton> DateButtons { get; } = new List<CalendarCombo.DateButton>();
        public Appearance Appearance { get; set; } = new Appearance();
        /// <summary>
        /// NullDateLabel is only stored: after Value is set to null the picker still shows its last
        /// date, unlike Infragistics, which shows this label for a null date.
        /// </summary>
        public string NullDateLabel { get; set; }
        public int NonAutoSizeHeight { get; set; }
        public bool AutoSelect { get; set; }
        public bool AllowMonthPopup { get; set; }

        protected override void OnValueChanged(EventArgs e) { isNull = false; base.OnValueChanged(e); }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }
}

namespace Infragistics.Win.UltraWinSchedule.CalendarCombo
{
    /// <summary>A button under the drop-down calendar (Today, None).</summary>
    public partial class DateButton
    {
        public string Caption { get; set; }
        public object Key { get; set; }
    }
}
