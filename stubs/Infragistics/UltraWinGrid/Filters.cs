// Stand-in for Infragistics UltraWinGrid row filters: conditions per column that hide the rows they reject.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Text.RegularExpressions;

namespace Infragistics.Win.UltraWinGrid
{
    public partial class FilterCondition
    {
        public FilterCondition() { }
        public FilterCondition(UltraGridColumn column, FilterComparisionOperator comparisionOperator, object compareValue)
        {
            Column = column;
            ComparisionOperator = comparisionOperator;
            CompareValue = compareValue;
        }
        public FilterCondition(FilterComparisionOperator comparisionOperator, object compareValue) : this(null, comparisionOperator, compareValue) { }

        public UltraGridColumn Column { get; internal set; }
        public FilterComparisionOperator ComparisionOperator { get; set; }
        public object CompareValue { get; set; }

        /// <summary>Whether the row's value in the column passes the comparison.</summary>
        public virtual bool MeetsCriteria(UltraGridRow row)
        {
            object v = row.Cells[Column].Value;
            string text = row.Cells[Column].FormatValue(v), cmp = Convert.ToString(CompareValue, CultureInfo.CurrentCulture) ?? "";
            StringComparison ic = StringComparison.CurrentCultureIgnoreCase;
            switch (ComparisionOperator)
            {
                case FilterComparisionOperator.StartsWith: return text.StartsWith(cmp, ic);
                case FilterComparisionOperator.DoesNotStartWith: return !text.StartsWith(cmp, ic);
                case FilterComparisionOperator.EndsWith: return text.EndsWith(cmp, ic);
                case FilterComparisionOperator.DoesNotEndWith: return !text.EndsWith(cmp, ic);
                case FilterComparisionOperator.Contains: return text.IndexOf(cmp, ic) >= 0;
                case FilterComparisionOperator.DoesNotContain: return text.IndexOf(cmp, ic) < 0;
                case FilterComparisionOperator.Like: return Like(text, cmp);
                case FilterComparisionOperator.NotLike: return !Like(text, cmp);
                case FilterComparisionOperator.Match: return Regex.IsMatch(text, cmp);
                case FilterComparisionOperator.DoesNotMatch: return !Regex.IsMatch(text, cmp);
            }
            int c = Compare(v, CompareValue);
            switch (ComparisionOperator)
            {
                case FilterComparisionOperator.Equals: return c == 0;
                case FilterComparisionOperator.NotEquals: return c != 0;
                case FilterComparisionOperator.LessThan: return c < 0;
                case FilterComparisionOperator.LessThanOrEqualTo: return c <= 0;
                case FilterComparisionOperator.GreaterThan: return c > 0;
                case FilterComparisionOperator.GreaterThanOrEqualTo: return c >= 0;
            }
            return true;
        }

        private static int Compare(object v, object cmp)
        {
            if (v != null && !(v is DBNull) && cmp != null && !(cmp is DBNull) && v.GetType() != cmp.GetType() && v is IConvertible)
            {
                try { cmp = Convert.ChangeType(cmp, v.GetType(), CultureInfo.CurrentCulture); } catch (Exception) { }
            }
            return RowsCollection.CompareValues(v, cmp);
        }

        private static bool Like(string text, string pattern)
        {
            string re = "^" + Regex.Escape(pattern).Replace("\\*", ".*").Replace("\\?", ".") + "$";
            return Regex.IsMatch(text, re, RegexOptions.IgnoreCase);
        }
    }

    public partial class FilterConditionsCollection : IEnumerable<FilterCondition>
    {
        private readonly List<FilterCondition> list = new List<FilterCondition>();
        private readonly ColumnFilter owner;

        internal FilterConditionsCollection(ColumnFilter owner) { this.owner = owner; }

        public int Count { get { return list.Count; } }
        public FilterCondition this[int index] { get { return list[index]; } }
        public object[] All { get { return list.ToArray(); } }

        public int Add(FilterCondition condition) { if (condition.Column == null) condition.Column = owner.Column; list.Add(condition); owner.Changed(); return list.Count - 1; }
        public int Add(FilterComparisionOperator op, object compareValue) { return Add(new FilterCondition(owner.Column, op, compareValue)); }
        public void Remove(FilterCondition condition) { list.Remove(condition); owner.Changed(); }
        public void Clear() { list.Clear(); owner.Changed(); }

        public IEnumerator<FilterCondition> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    public enum FilterLogicalOperator { And, Or }

    public partial class ColumnFilter
    {
        internal ColumnFilter(UltraGridColumn column) { Column = column; FilterConditions = new FilterConditionsCollection(this); }

        public UltraGridColumn Column { get; private set; }
        public FilterConditionsCollection FilterConditions { get; private set; }
        public FilterLogicalOperator LogicalOperator { get; set; }
        internal bool Suspended { get; set; }

        public void ClearFilterConditions() { FilterConditions.Clear(); }

        /// <summary>Whether the row passes this column's conditions (all with And, any with Or).</summary>
        public bool MeetsCriteria(UltraGridRow row)
        {
            if (FilterConditions.Count == 0) return true;
            foreach (FilterCondition c in FilterConditions)
            {
                bool ok = c.MeetsCriteria(row);
                if (LogicalOperator == FilterLogicalOperator.Or && ok) return true;
                if (LogicalOperator == FilterLogicalOperator.And && !ok) return false;
            }
            return LogicalOperator == FilterLogicalOperator.And;
        }

        internal ColumnFilter Clone()
        {
            ColumnFilter f = new ColumnFilter(Column) { LogicalOperator = LogicalOperator, Suspended = true };
            foreach (FilterCondition c in FilterConditions) f.FilterConditions.Add(c);
            f.Suspended = false;
            return f;
        }

        internal void Changed() { if (!Suspended && Column != null) Column.Changed(); }
    }

    public partial class ColumnFiltersCollection : IEnumerable<ColumnFilter>
    {
        private readonly Dictionary<UltraGridColumn, ColumnFilter> filters = new Dictionary<UltraGridColumn, ColumnFilter>();
        private readonly UltraGridBand band;

        internal ColumnFiltersCollection(UltraGridBand band) { this.band = band; }

        public int Count { get { return filters.Count; } }
        public ColumnFilter this[UltraGridColumn column]
        {
            get
            {
                ColumnFilter f;
                if (!filters.TryGetValue(column, out f)) filters[column] = f = new ColumnFilter(column);
                return f;
            }
        }
        public ColumnFilter this[string key] { get { return this[band.Columns[key]]; } }
        public ColumnFilter this[int index] { get { return this[band.Columns[index]]; } }

        public void ClearAllFilters() { foreach (ColumnFilter f in filters.Values) f.FilterConditions.Clear(); }

        internal void Replace(ColumnFilter filter) { filters[filter.Column] = filter; filter.Changed(); }

        internal bool MeetsCriteria(UltraGridRow row)
        {
            foreach (ColumnFilter f in filters.Values) if (!f.MeetsCriteria(row)) return false;
            return true;
        }

        public IEnumerator<ColumnFilter> GetEnumerator() { return filters.Values.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return filters.Values.GetEnumerator(); }
    }

}
