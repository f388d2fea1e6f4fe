/*
 * Builds a new profile on each call. Its role is Administrator only when the authorization check
 * grants the Administrator permission, and User otherwise.
 */
using EvneNo.Server.Data.Security;

namespace EvneNo.Console.Web
{
	public enum UserRole
	{
		User = 0,
		Administrator = 1
	}

	/// <summary>
	/// The signed-in user's profile as the reports read it.
	/// </summary>
	public class UserProfile
	{
		public class ProfileSettings
		{
			public UserRole Role { get; set; }
		}

		public ProfileSettings Settings { get; private set; }

		public static UserProfile GetProfile()
		{
			bool administrator = WebHelper.Authorization.Check(Permission.Administrator);
			return new UserProfile { Settings = new ProfileSettings { Role = administrator ? UserRole.Administrator : UserRole.User } };
		}
	}
}
