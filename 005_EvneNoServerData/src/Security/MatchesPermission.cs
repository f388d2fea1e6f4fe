namespace EvneNo.Server.Data.Security
{
	/// <summary>
	/// Tag permission ids that grant access to the matches of every endpoint.
	/// </summary>
	public static class MatchesPermission
	{
		public const int FullMatches = PermissionsHelper.AllEndpointsPermissionId;
	}
}
