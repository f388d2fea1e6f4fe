namespace EvneNo.Server.Data
{
	/// <summary>
	/// The SET DEADLOCK_PRIORITY values.
	/// </summary>
	public static class DeadLockPriority
	{
		public const int Low = -5;
	}
}
