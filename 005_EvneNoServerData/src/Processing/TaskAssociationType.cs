/*
 * Kinds of task association; DataAssociationType reuses these numbers for its Policy and Task
 * members.
 */
namespace EvneNo.Server.Data.Processing
{
	public enum TaskAssociationType
	{
		Regular = 0,
		PrivatePolicy = 1
	}
}
