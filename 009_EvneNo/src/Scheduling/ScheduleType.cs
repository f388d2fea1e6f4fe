namespace EvneNo.Scheduling
{
    /// <summary>
    /// The trigger a schedule uses.
    /// </summary>
    public enum ScheduleType
    {
        None = 0,
        ScheduleByDay,
        ScheduleByWeek,
        ScheduleByMonth,
    }
}
