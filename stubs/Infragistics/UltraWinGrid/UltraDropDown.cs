// Stand-in for Infragistics UltraWinGrid.UltraDropDown: a grid of choices that a column or cell takes as its value list.
using System;
using System.Collections.Generic;

namespace Infragistics.Win.UltraWinGrid
{
    public partial class UltraDropDown : UltraGrid, IValueList
    {
        public UltraDropDown() { Visible = false; }

        public string ValueMember { get; set; }
        public string DisplayMember { get; set; }

        /// <summary>The display member's text of the row whose value member equals the value.</summary>
        public string GetText(object dataValue)
        {
            foreach (KeyValuePair<object, string> item in Items())
                if (Equals(item.Key, dataValue) || Convert.ToString(item.Key) == Convert.ToString(dataValue)) return item.Value;
            return dataValue == null || dataValue is DBNull ? "" : dataValue.ToString();
        }

        internal List<KeyValuePair<object, string>> Items()
        {
            List<KeyValuePair<object, string>> items = new List<KeyValuePair<object, string>>();
            UltraGridBand band = DisplayLayout.Bands[0];
            if (band.Columns.Count == 0) return items;
            UltraGridColumn vc = band.Columns.Find(ValueMember ?? "") ?? band.Columns[0];
            UltraGridColumn dc = band.Columns.Find(DisplayMember ?? "") ?? vc;
            foreach (UltraGridRow r in Rows) items.Add(new KeyValuePair<object, string>(r.Cells[vc].Value, r.Cells[dc].Text));
            return items;
        }
    }
}
