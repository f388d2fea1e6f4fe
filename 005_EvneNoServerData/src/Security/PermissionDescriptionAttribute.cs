/*
 * Gives a field a title and a settable parent Category that starts as None, which
 * GetPermissionsStructure places directly under the root for categories.
 */
using System;

namespace EvneNo.Server.Data.Security
{
	[AttributeUsage(AttributeTargets.Field, Inherited = false)]
	public sealed class PermissionDescriptionAttribute : Attribute
	{
		public PermissionDescriptionAttribute(string title)
		{
			Title = title;
			Category = PermissionCategory.None;
		}

		public string Title { get; private set; }
		public PermissionCategory Category { get; set; }
	}
}
