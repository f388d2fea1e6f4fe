namespace EvneNo.Scheduling
{
    /// <summary>
    /// Months of the year, numbered as DateTime.Month.
    /// </summary>
    public enum Month
    {
        January = 1,
        February,
        March,
        April,
        May,
        June,
        July,
        August,
        September,
        October,
        November,
        December,
    }
}
