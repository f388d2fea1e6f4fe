/*
 * Renders one comparison of a field as SQL text. The constructors store the field, operator and
 * value mode, and SetValues flattens the values into Values. ToString picks the SQL form by
 * operator and formats each value through SqlHelper.GetFormatedValue with the stored mode.
 * SetValue replaces the values later, so a built statement can be rendered again with new data.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace EvneNo.Server.Data.SqlBuilder
{
    public class SqlCondition : ISqlWhereClause
    {
        /// <summary>
        /// True when the caller passed at least one value, even if flattening left Values empty. In
        /// and NotIn use it to tell a sub-select from an empty list.
        /// </summary>
        private bool hasValues;

        /// <summary>
        /// With no values, hasValues is false, so In and NotIn render EXISTS forms and Equals
        /// renders IS NULL.
        /// </summary>
        public SqlCondition(string field, SqlComparisonOperator comparisonOperator)
            : this(field, comparisonOperator, ValueMode.Raw, new object[0])
        {
        }

        public SqlCondition(string field, SqlComparisonOperator comparisonOperator, string value)
            : this(field, comparisonOperator, ValueMode.Value, new object[] { value })
        {
        }

        public SqlCondition(string field, SqlComparisonOperator comparisonOperator, object value)
            : this(field, comparisonOperator, ValueMode.Raw, new object[] { value })
        {
        }

        /// <summary>
        /// A condition on the field (for EXISTS, and for IN with no values, a sub-select).
        /// Values that are lists (a string or byte array aside) give their items.
        /// </summary>
        public SqlCondition(string field, SqlComparisonOperator comparisonOperator, ValueMode valueMode, params object[] values)
        {
            if (string.IsNullOrEmpty(field))
                throw new ArgumentException("field is null or empty.", "field");
            if (!EnumUtility.IsDefined(comparisonOperator))
                throw new ArgumentOutOfRangeException("comparisonOperator");

            Field = field;
            ComparisonOperator = comparisonOperator;
            ValueMode = valueMode;
            Values = new List<object>();
            SetValues(values);
        }

        public string Field { get; private set; }
        public SqlComparisonOperator ComparisonOperator { get; private set; }
        public ValueMode ValueMode { get; private set; }
        public List<object> Values { get; private set; }

        /// <summary>
        /// Sets the value the condition compares with, so that the statement can be run again.
        /// </summary>
        public void SetValue(object value)
        {
            SetValues(new object[] { value });
        }

        private void SetValues(object[] values)
        {
            // Clearing first makes SetValue replace the previous values instead of appending to
            // them.
            Values.Clear();
            hasValues = values != null && values.Length > 0;
            if (!hasValues)
                return;

            foreach (object value in values)
            {
                // Strings and byte arrays are enumerable but count as single values. Other
                // sequences spread their items, so a List<int> of 1, 2 and 3 yields three values.
                var list = value as IEnumerable;
                if (list != null && !(value is string) && !(value is byte[]))
                    Values.AddRange(list.Cast<object>());
                else
                    Values.Add(value);
            }
        }

        private string GetValue(object value)
        {
            return SqlHelper.GetFormatedValue(ValueMode, value);
        }

        /// <summary>
        /// The single comparisons need exactly one value; zero or several throw when the SQL is
        /// rendered.
        /// </summary>
        private string GetSingleValue()
        {
            if (Values.Count != 1)
                throw new SqlBuilderException(string.Format("The {0} condition needs one value.", ComparisonOperator));

            return GetValue(Values[0]);
        }

        public override string ToString()
        {
            switch (ComparisonOperator)
            {
                case SqlComparisonOperator.Equals:
                case SqlComparisonOperator.NotEqualTo:
                    bool equals = ComparisonOperator == SqlComparisonOperator.Equals;
                    // A missing, null or DBNull first value turns equality into IS NULL and
                    // inequality into IS NOT NULL, because = NULL never matches in SQL.
                    if (Values.Count == 0 || Values[0] == null || Values[0] is DBNull)
                        return Field + (equals ? " IS NULL" : " IS NOT NULL");
                    return string.Format("{0}{1}{2}", Field, equals ? "=" : "<>", GetSingleValue());
                case SqlComparisonOperator.Less:
                    return string.Format("{0}<{1}", Field, GetSingleValue());
                case SqlComparisonOperator.LessOrEqual:
                    return string.Format("{0}<={1}", Field, GetSingleValue());
                case SqlComparisonOperator.Greater:
                    return string.Format("{0}>{1}", Field, GetSingleValue());
                case SqlComparisonOperator.GreaterOrEqual:
                    return string.Format("{0}>={1}", Field, GetSingleValue());
                case SqlComparisonOperator.Like:
                    return string.Format("{0} LIKE {1}", Field, GetSingleValue());
                case SqlComparisonOperator.NotLike:
                    return string.Format("{0} NOT LIKE {1}", Field, GetSingleValue());
                case SqlComparisonOperator.LikeAny:
                    // With no values LikeAny renders 1=0, which is always false. Otherwise each
                    // value gives its own LIKE and they are joined by OR, for example (F LIKE x OR
                    // F LIKE y).
                    if (Values.Count == 0)
                        return "1=0";
                    return "(" + Values.Join(" OR ", value => Field + " LIKE " + GetValue(value)) + ")";
                case SqlComparisonOperator.In:
                case SqlComparisonOperator.NotIn:
                    bool notIn = ComparisonOperator == SqlComparisonOperator.NotIn;
                    // When no values were given at all, Field holds a sub-select, rendered as
                    // EXISTS or NOT EXISTS.
                    if (!hasValues)
                        return string.Format(notIn ? "NOT EXISTS ({0})" : "EXISTS ({0})", Field);
                    // Values that were given but flattened to nothing, such as an empty list, make
                    // NotIn always true and In always false, because IN () would not be valid SQL.
                    if (Values.Count == 0) // nothing is in an empty list
                        return notIn ? "1=1" : "1=0";
                    // Each value is formatted and the results are joined with commas, for example
                    // F IN (1,2,3).
                    return string.Format(notIn ? "{0} NOT IN ({1})" : "{0} IN ({1})", Field, Values.Join(",", GetValue));
                case SqlComparisonOperator.IsNull:
                    return Field + " IS NULL";
                case SqlComparisonOperator.IsNotNull:
                    return Field + " IS NOT NULL";
                case SqlComparisonOperator.Between:
                    // BETWEEN takes exactly two values, the low bound first and the high bound
                    // second.
                    if (Values.Count != 2)
                        throw new SqlBuilderException("The BETWEEN condition needs two values.");
                    return string.Format("{0} BETWEEN {1} AND {2}", Field, GetValue(Values[0]), GetValue(Values[1]));
                case SqlComparisonOperator.Exists:
                    return string.Format("EXISTS ({0})", Field);
                case SqlComparisonOperator.NotExists:
                    return string.Format("NOT EXISTS ({0})", Field);
                default:
                    throw new SqlBuilderException("The comparison operator is unknown.");
            }
        }

        /// <summary>
        /// The bits of the field that the mask selects.
        /// </summary>
        public static string GetBinaryAnd(string field, int mask)
        {
            // For example, field F and mask 4 give (F & 4); the parentheses keep the result
            // grouped when it is compared.
            return string.Format("({0} & {1})", field, mask);
        }

        /// <summary>
        /// The LIKE pattern that matches the filter anywhere in the text.
        /// </summary>
        public static string GetFilterMatchAny(string filter)
        {
            // The filter is inserted as it is, so any % or _ in it also acts as a wildcard.
            return string.Format("%{0}%", filter);
        }
    }
}
