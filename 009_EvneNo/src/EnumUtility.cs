using System;
using System.Collections.Generic;

namespace EvneNo
{
    /// <summary>
    /// Helpers for enumerations: names, value lists and flags.
    /// </summary>
    public static class EnumUtility
    {
        public static string GetNameFromValue<T>(T value)
        {
            return Enum.GetName(typeof(T), value) ?? value.ToString();
        }

        /// <summary>
        /// Lists the values of the enumeration with their names.
        /// </summary>
        public static List<IntStringPair> GetValuesAsList<T>()
        {
            var result = new List<IntStringPair>();
            foreach (T value in Enum.GetValues(typeof(T)))
                result.Add(new IntStringPair(Convert.ToInt32(value), GetNameFromValue(value)));

            return result;
        }

        /// <summary>
        /// Lists the values of the enumeration that lie within the mask.
        /// </summary>
        public static List<IntStringPair> GetValuesAsList<T>(int mask)
        {
            return GetValuesAsList<T>().FindAll(pair => (pair.First & mask) == pair.First);
        }

        public static bool IsDefined<T>(T value)
        {
            return Enum.IsDefined(typeof(T), value);
        }

        /// <summary>
        /// Tells whether all bits of the flag are set in the value.
        /// </summary>
        public static bool IsFlagSet<T>(T value, T flag)
        {
            long flagBits = Convert.ToInt64(flag);
            return (Convert.ToInt64(value) & flagBits) == flagBits;
        }

        /// <summary>
        /// Tells whether any bit of the flags is set in the value.
        /// </summary>
        public static bool IsAnyFlagSet<T>(T value, T flags)
        {
            return (Convert.ToInt64(value) & Convert.ToInt64(flags)) != 0;
        }

        public static T Parse<T>(string value)
        {
            return (T)Enum.Parse(typeof(T), value, true);
        }
    }
}
