using System;

namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// NumberValidator
    /// </summary>
    public class RangeValidator : Validator
    {
        public string ValidationRule { get; set; }
        /// <summary>
        /// Validates that the value can be parsed as a number
        /// </summary>
        public bool Validate<T>(T value)
        {
            int dashIndex = ValidationRule.IndexOf('-');
            long currentValue;
            if (!long.TryParse(value as string, out currentValue))
            {
                //couldn't parse value to long!!
                return false;
            }
            return true;
        }
    }
}
