using System;
using System.Collections.Generic;
using System.Reflection;

namespace EvneNo
{
    /// <summary>
    /// Helpers for enumerations: names, value lists and flags.
    /// </summary>
    public static class EnumUtility
    {
        /// <summary>
        /// The name first declared for the value (a later name of the same value is an alias).
        /// </summary>
        public static string GetNameFromValue<T>(T value)
        {
            foreach (FieldInfo field in typeof(T).GetFields(BindingFlags.Public | BindingFlags.Static))
            {
                if (field.GetValue(null).Equals(value))
                    return field.Name;
            }

            return value.ToString();
        }

        /// <summary>
        /// Lists the values of the enumeration, each once, with their names, in the order declared.
        /// </summary>
        public static List<IntStringPair> GetValuesAsList<T>()
        {
            var result = new List<IntStringPair>();
            foreach (FieldInfo field in typeof(T).GetFields(BindingFlags.Public | BindingFlags.Static))
            {
                int value = Convert.ToInt32(field.GetValue(null));
                if (!result.Exists(pair => pair.First == value))
                    result.Add(new IntStringPair(value, field.Name));
            }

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
