/*
 * SQL Server error numbers: 1205 for a deadlock victim and 1222 for a lock request timeout.
 */
namespace EvneNo.Server.Data
{
	public enum SqlErrorCode
	{
		Deadlock = 1205,
		LockTimeOut = 1222,
		DeadlockVictim = Deadlock,
	}
}
