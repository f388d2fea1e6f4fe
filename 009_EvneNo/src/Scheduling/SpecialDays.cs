namespace EvneNo.Scheduling
{
    /// <summary>
    /// Days of a month that are not given by their number; they follow the days 1 - 31.
    /// </summary>
    public enum SpecialDays
    {
        /// <summary>
        /// The last day of the month.
        /// </summary>
        Last = 32,
    }
}
