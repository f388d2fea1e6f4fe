using System.Collections.Generic;
using EvneNo.Console.Processing.Filtering;
using EvneNo.Server.Data;

namespace EvneNo.Console.Web
{
    /// <summary>
    /// Provides access to module's filters and operators.
    /// </summary>
    public static class FiltersOperatorsDataSource
    {
        /// <summary>
        /// Gets operators for integer filters.
        /// </summary>
        public static List<IntStringPair> GetIntOperators()
        {
            return EnumUtility.GetValuesAsList<IntConditionOperator>();
        }

        /// <summary>
        /// Gets operators for string filters.
        /// </summary>
        public static List<IntStringPair> GetStringOperators()
        {
            return EnumUtility.GetValuesAsList<StringConditionOperator>();
        }

        /// <summary>
        /// Gets operators for date filters.
        /// </summary>
        public static List<IntStringPair> GetDateOperators()
        {
            return EnumUtility.GetValuesAsList<DateConditionOperator>();
        }

        /// <summary>
        /// Gets operators for list filters.
        /// </summary>
        public static List<IntStringPair> GetListOperators()
        {
            return EnumUtility.GetValuesAsList<ListConditionOperator>();
        }
    }
}
