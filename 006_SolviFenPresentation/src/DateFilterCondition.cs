/*
 * Lets a grid date filter match on calendar day alone. The constructor copies the column, operator
 * and compare value of an existing condition into the base class. When the compare value is a
 * DateTime, rows are judged by comparing only the Date parts; any other compare value falls back
 * to the base evaluation.
 */
namespace SolviFen.Presentation
{
    using SolviFen.BusinessEntities;
    using Infragistics.Win;
    using Infragistics.Win.UltraWinGrid;
    using System;

    internal class DateFilterCondition : Infragistics.Win.UltraWinGrid.FilterCondition
    {
        /// <summary>
        /// Kept so MeetsCriteria reads the operator from the wrapped condition.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.FilterCondition _originalFilterCondition;

        public DateFilterCondition(Infragistics.Win.UltraWinGrid.FilterCondition originalFilterCondition) : base(originalFilterCondition.Column, originalFilterCondition.ComparisionOperator, originalFilterCondition.CompareValue)
        {
            this._originalFilterCondition = originalFilterCondition;
        }

        public override bool MeetsCriteria(UltraGridRow row)
        {
            if (!(base.CompareValue is DateTime))
            {
                return base.MeetsCriteria(row);
            }
            // Time of day is dropped on both sides. A cell at 15:30 on the same day as a compare
            // value at 00:00 passes Equals and fails GreaterThan.
            DateTime compareValue = (DateTime) base.CompareValue;
            if (this._originalFilterCondition.ComparisionOperator == FilterComparisionOperator.GreaterThan)
            {
                // The compare value is written first, so GreaterThan keeps rows whose cell day is
                // later than the compare day.
                return (compareValue.Date < ((DateTime) row.Cells[base.Column].Value).Date);
            }
            if (this._originalFilterCondition.ComparisionOperator == FilterComparisionOperator.GreaterThanOrEqualTo)
            {
                return (compareValue.Date <= ((DateTime) row.Cells[base.Column].Value).Date);
            }
            if (this._originalFilterCondition.ComparisionOperator == FilterComparisionOperator.LessThan)
            {
                return (compareValue.Date > ((DateTime) row.Cells[base.Column].Value).Date);
            }
            if (this._originalFilterCondition.ComparisionOperator == FilterComparisionOperator.LessThanOrEqualTo)
            {
                return (compareValue.Date >= ((DateTime) row.Cells[base.Column].Value).Date);
            }
            if (this._originalFilterCondition.ComparisionOperator == FilterComparisionOperator.NotEquals)
            {
                return (compareValue.Date != ((DateTime) row.Cells[base.Column].Value).Date);
            }
            // Any operator not tested above, Equals included, ends here as same-day equality.
            return (compareValue.Date == ((DateTime) row.Cells[base.Column].Value).Date);
        }
    }
}
