/*
 * Binds a Permission value to its description attribute through SecureItemInfo.
 */
namespace EvneNo.Server.Data.Security
{
	public class PermissionMetaData : SecureItemInfo<Permission>
	{
		public PermissionMetaData(Permission value, PermissionDescriptionAttribute description)
			: base(value, description)
		{
		}
	}
}
