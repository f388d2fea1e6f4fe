/*
 * Turns a date filter into a SQL condition. The operator decides whether Value must be a date, a
 * whole number or nothing, and GetSql maps each operator to a range on the column. Ranges are
 * half-open, at least the start and less than the end, with both bounds rendered by
 * SqlHelper.GetDateString. OnOrAfter has only a start and OnOrBefore only an end. Relative ranges
 * are computed from DateTime.Now when GetSql runs.
 */
using System;
using System.Runtime.Serialization;
using System.Globalization;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Console.Processing.Filtering {
    [DataContract(Name = "Date", Namespace = "http://www.evneno.com")]
    public class DateFilterCondition : BaseStringFilterCondition<DateConditionOperator> {
        /// <summary>
        /// Parses with the invariant culture and treats a value with no zone information as local
        /// time.
        /// </summary>
        protected static Boolean GetDateTime(String value, out DateTime result) {
            return DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal, out result);
        }

        /// <summary>
        /// Called by the date operators; throws ApplicationException when Value does not parse.
        /// </summary>
        private DateTime GetDateTime() {
            DateTime date;
            if (GetDateTime(this.Value, out date)) {
                return date;
            }
            else {
                throw new ApplicationException("The date time value could not be parsed.");
            }
        }

        public override String Value {
            get { return base.Value; }
            // Invalid input is stored as an empty string rather than rejected. The check depends
            // on Type, so Operator has to be set first; the data contract serializer's default
            // alphabetical order reads Operator before Value. Example: under LastXDays, "7" is
            // kept and "abc" becomes empty.
            set {
                DateTime parsedDate;
                Int32 parsedInt;

                switch (this.Type) {
                    case DateFilterType.Date:
                        base.Value = GetDateTime(value, out parsedDate) ? value : String.Empty;
                        break;

                    case DateFilterType.Integer:
                        base.Value = Int32.TryParse(value, out parsedInt) ? value : String.Empty;
                        break;

                    case DateFilterType.Nothing:
                    default:
                        base.Value = String.Empty;
                        break;
                }
            }
        }

        /// <summary>
        /// Operators that take no value, such as Today, count as set even though their Value is
        /// stored empty.
        /// </summary>
        public override bool HasValue {
            get {
                if (this.Type == DateFilterType.Nothing) {
                    return true;
                }

                return base.HasValue;
            }
        }

        public DateFilterCondition() : base() { }
        public DateFilterCondition(DateFilterItem item) : base(item) { }

        /// <summary>
        /// Derived from Operator on each read. Operators outside the date and count groups,
        /// including fixed ranges such as ThisMonth, fall to Nothing.
        /// </summary>
        public DateFilterType Type {
            get {
                switch (this.Operator) {
                    case DateConditionOperator.OnOrBefore:
                    case DateConditionOperator.OnOrAfter:
                    case DateConditionOperator.On: {
                            return DateFilterType.Date;
                        }
                    case DateConditionOperator.LastXDays:
                    case DateConditionOperator.LastXWeeks:
                    case DateConditionOperator.LastXMonths:
                    case DateConditionOperator.LastXYears: {
                            return DateFilterType.Integer;
                        }
                    default: {
                            return DateFilterType.Nothing;
                        }
                }
            }
        }

        /// <summary>
        /// Steps back to the most recent first day of the week in the invariant culture, which is
        /// Sunday, and keeps the time of day. Example: a Wednesday gives an offset of 3 and moves
        /// back three days. If Monday were the first day, a Sunday would give -1, corrected to 6.
        /// </summary>
        private static DateTime GetFirstDayOfWeek(DateTime date) {
            DayOfWeek firstDayOfWeek = CultureInfo.InvariantCulture.DateTimeFormat.FirstDayOfWeek;
            Int32 offset = date.DayOfWeek - firstDayOfWeek;

            if (offset == 0) {
                return date;
            }

            if (offset < 0) {
                offset += 7;
            }

            return date.AddDays(-offset);
        }

        public override ISqlWhereClause GetSql(String columnDefinition) {
            if (this.Operator == DateConditionOperator.OnOrBefore || this.Operator == DateConditionOperator.OnOrAfter) {
                DateTime date = this.GetDateTime();
                // OnOrBefore compares against the next day with less-than, so times later on the
                // chosen day are included. OnOrAfter starts at the parsed value itself.
                if (this.Operator == DateConditionOperator.OnOrBefore) {
                    return new SqlCondition(columnDefinition, SqlComparisonOperator.LessThan,
                                            SqlHelper.GetDateString(date.AddDays(1)));
                }
                else {
                    return new SqlCondition(columnDefinition, SqlComparisonOperator.GreaterEquals,
                                            SqlHelper.GetDateString(date));
                }
            }
            else {
                DateTime first, last;
                switch (this.Operator) {
                    case DateConditionOperator.On: {
                            first = this.GetDateTime();
                            last = first.AddDays(1);
                            break;
                        }
                    case DateConditionOperator.Today: {
                            first = DateTime.Now;
                            last = first.AddDays(1);
                            break;
                        }
                    case DateConditionOperator.Yesterday: {
                            last = DateTime.Now;
                            first = last.AddDays(-1);
                            break;
                        }
                    // Runs from now minus six days to now plus one day, which is seven day-steps
                    // counting today.
                    case DateConditionOperator.Last7Days: {
                            DateTime dtNow = DateTime.Now;
                            last = dtNow.AddDays(1);
                            first = dtNow.AddDays(-6);
                            break;
                        }
                    // The week before the current one: it ends where this week starts and begins
                    // seven days earlier.
                    case DateConditionOperator.LastWeek: {
                            last = GetFirstDayOfWeek(DateTime.Now);
                            first = last.AddDays(-7);
                            break;
                        }
                    case DateConditionOperator.ThisWeek: {
                            first = GetFirstDayOfWeek(DateTime.Now);
                            last = first.AddDays(7);
                            break;
                        }
                    case DateConditionOperator.LastMonth: {
                            DateTime dtNow = DateTime.Now;
                            // The first day of this month is the end. Stepping back one day lands
                            // in the previous month, whose first day becomes the start. In a
                            // year's first month, this crosses into the prior year.
                            last = new DateTime(dtNow.Year, dtNow.Month, 1);
                            first = last.AddDays(-1);
                            first = new DateTime(first.Year, first.Month, 1);
                            break;
                        }
                    case DateConditionOperator.ThisMonth: {
                            DateTime dtNow = DateTime.Now;
                            first = new DateTime(dtNow.Year, dtNow.Month, 1);
                            last = first.AddMonths(1);
                            break;
                        }
                    case DateConditionOperator.LastYear: {
                            DateTime dtNow = DateTime.Now;
                            last = new DateTime(dtNow.Year, 1, 1);
                            first = last.AddDays(-1);
                            first = new DateTime(first.Year, 1, 1);
                            break;
                        }
                    case DateConditionOperator.ThisYear: {
                            DateTime dtNow = DateTime.Now;
                            first = new DateTime(dtNow.Year, 1, 1);
                            Int32 year = dtNow.Year;
                            // The end is the day after the last day of the year's last month,
                            // which is the first day of the next year.
                            Int32 month = CultureInfo.InvariantCulture.Calendar.GetMonthsInYear(year);
                            last = new DateTime(year, month, CultureInfo.InvariantCulture.Calendar.GetDaysInMonth(year, month)).AddDays(1);
                            break;
                        }
                    case DateConditionOperator.LastXDays: {
                            DateTime dtNow = DateTime.Now;
                            last = dtNow.AddDays(1);
                            // Counts today as one of the X days. Example: Value "3" gives a start
                            // of now minus 2 days and an end of now plus 1 day. An empty Value
                            // makes Int32.Parse throw FormatException.
                            first = dtNow.AddDays(-Int32.Parse(this.Value) + 1);
                            break;
                        }
                    case DateConditionOperator.LastXWeeks: {
                            DateTime dtNow = DateTime.Now;
                            last = dtNow.AddDays(1);
                            // Starts from this week's first day. Value 3 moves back two more weeks
                            // (14 days), while 1, 0 or a negative value keeps only the current
                            // week.
                            first = GetFirstDayOfWeek(dtNow);
                            Int32 value = Int32.Parse(this.Value);
                            if (value > 1) {
                                value--;
                                first = first.AddDays(-(value * 7));
                            }
                            break;
                        }
                    case DateConditionOperator.LastXMonths: {
                            DateTime dtNow = DateTime.Now;
                            last = dtNow.AddDays(1);
                            first = new DateTime(dtNow.Year, dtNow.Month, 1);
                            Int32 value = Int32.Parse(this.Value);
                            // Same pattern by months: Value 3 starts on the first day of the month
                            // two months back, and the end is still now plus one day.
                            if (value > 1) {
                                value--;
                                first = first.AddMonths(-value);
                            }
                            break;
                        }
                    case DateConditionOperator.LastXYears: {
                            DateTime dtNow = DateTime.Now;
                            last = dtNow.AddDays(1);
                            first = new DateTime(dtNow.Year, 1, 1);
                            Int32 value = Int32.Parse(this.Value);
                            if (value > 1) {
                                value--;
                                first = first.AddYears(-value);
                            }
                            break;
                        }
                    default: {
                            throw new ApplicationException("The date condition's operator value is invalid.");
                        }
                }

                SqlConditions conditions = new SqlConditions(SqlLogicalOperator.And);
                conditions.Add(columnDefinition, SqlComparisonOperator.GreaterEquals, SqlHelper.GetDateString(first));
                conditions.Add(columnDefinition, SqlComparisonOperator.LessThan, SqlHelper.GetDateString(last));
                return conditions;
            }
        }

        public override IFilterCondition Clone() {
            // Copies Id, Item, Operator and Value into a fresh instance. Value is copied after
            // Operator, so the override re-validates it under the same operator.
            return this.UpdateCopy(new DateFilterCondition());
        }
    }
}
