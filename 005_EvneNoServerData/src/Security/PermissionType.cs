/*
 * Kind of stored permission: a code permission or a per-tag one.
 */
namespace EvneNo.Server.Data.Security
{
	public enum PermissionType
	{
		Code = 0,
		Tag = 1
	}
}
