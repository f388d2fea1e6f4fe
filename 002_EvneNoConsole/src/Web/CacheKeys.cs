/*
 * Names the keys for application cache entries. The static constructor passes this type to
 * WebHelper.ValidateUniqueKeys when the class is first used.
 */
using System;

namespace EvneNo.Console.Web
{
	/// <summary>
	/// Key used in the Context.Cache.
	/// </summary>
	public sealed class CacheKeys
	{
		public const string PrimaryKeyInfos = "PrimaryKeyInfos";
		public const string Roles = "Roles";
		public const string RolePermissions = "RolePermissions";

		static CacheKeys()
		{
			WebHelper.ValidateUniqueKeys(typeof(CacheKeys));
		}
	}
}
