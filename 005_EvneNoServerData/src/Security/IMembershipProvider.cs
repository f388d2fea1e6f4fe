/*
 * Membership source deciding user management, login access and the user name used for filtering.
 */
namespace EvneNo.Server.Data.Security
{
	public interface IMembershipProvider
	{
		bool CanManageUsers { get; }
		bool AllowLogin(string userName);
		string GetUserNameForFiltering(string name);
	}
}
