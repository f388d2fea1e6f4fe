namespace EvneNo.Server.Data.Security
{
	/// <summary>
	/// The permissions of the current user, read once and kept until invalidated.
	/// </summary>
	public class Authorization
	{
		private PermissionInfoList infos;

		public PermissionInfoList Infos
		{
			get
			{
				if (infos == null)
				{
					var userId = MembershipHelper.GetUserId();
					infos = userId == null ? new PermissionInfoList() : PermissionsHelper.GetUserPermissions(userId);
				}

				return infos;
			}
		}

		public void Invalidate()
		{
			infos = null;
		}

		public bool Check(Permission permission)
		{
			return Infos.Check(permission);
		}

		/// <summary>
		/// Gets the permissions on the given tag (0 for all endpoints).
		/// </summary>
		public TagPermissions Check(int tagId)
		{
			return Infos.Check(tagId);
		}

		public void Verify(Permission permission)
		{
			if (!Check(permission))
			{
				throw new SecurityException("The operation is not permitted.");
			}
		}
	}
}
