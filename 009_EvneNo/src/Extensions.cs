/*
 * Joins sequences into separated text, compares arrays item by item and gives extension shortcuts
 * that forward to EnumUtility. The four Join overloads all end in the one taking a StringBuilder
 * and a converter: the string-returning ones create the builder, and the ones without a converter
 * supply one that maps null to an empty string.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace EvneNo
{
    /// <summary>
    /// Extension methods used across the product.
    /// </summary>
    public static class Extensions
    {
        public static string Join<T>(this IEnumerable<T> items, string separator)
        {
            // A null item becomes empty text, e.g. {1, null, 3} with "," gives "1,,3".
            return items.Join(separator, item => item == null ? string.Empty : item.ToString());
        }

        public static string Join<T>(this IEnumerable<T> items, string separator, Func<T, string> toString)
        {
            var sb = new StringBuilder();
            items.Join(separator, sb, toString);
            return sb.ToString();
        }

        /// <summary>
        /// Appends the items to the string builder, separated.
        /// </summary>
        public static void Join<T>(this IEnumerable<T> items, string separator, StringBuilder sb)
        {
            items.Join(separator, sb, item => item == null ? string.Empty : item.ToString());
        }

        public static void Join<T>(this IEnumerable<T> items, string separator, StringBuilder sb, Func<T, string> toString)
        {
            // The separator goes before every item but the first, so an empty sequence appends
            // nothing.
            bool first = true;
            foreach (T item in items)
            {
                if (!first)
                    sb.Append(separator);
                sb.Append(toString(item));
                first = false;
            }
        }

        /// <summary>
        /// Compares two arrays item by item.
        /// </summary>
        public static bool Compare<T>(this T[] array, T[] other)
        {
            // Two null arrays are equal; a null and a non-null array are not.
            if (array == null || other == null)
                return array == other;

            if (array.Length != other.Length)
                return false;

            // The default comparer uses IEquatable<T> or Equals, so items compare by value where
            // their type defines it.
            var comparer = EqualityComparer<T>.Default;
            for (int i = 0; i < array.Length; i++)
            {
                if (!comparer.Equals(array[i], other[i]))
                    return false;
            }

            return true;
        }

        public static bool IsDefined<T>(this T value) where T : struct
        {
            return EnumUtility.IsDefined(value);
        }

        public static bool IsFlagSet<T>(this T value, T flag) where T : struct
        {
            return EnumUtility.IsFlagSet(value, flag);
        }
    }
}
