/*
 * Masking choices stored as the integers zero to three, with Nothing as the default.
 */
namespace EvneNo.Server.Data.Matches
{
	public enum MaskType
	{
		Nothing = 0,
		Unknown = 1,
		All = 2,
		LeaveLastFour = 3
	}
}
