namespace EvneNo.Server.Data.Security
{
	/// <summary>
	/// Tag permission ids that guard resources other than the endpoints' data.
	/// </summary>
	public static class SecurityResourceType
	{
		/// <summary>
		/// Reports read the data of all endpoints unfiltered only with the permissions on all endpoints.
		/// </summary>
		public const int Report = PermissionsHelper.AllEndpointsPermissionId;
	}
}
