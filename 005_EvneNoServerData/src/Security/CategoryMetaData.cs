/*
 * Node of the permission tree: a PermissionCategory with its description plus child categories and
 * permissions, both lists starting empty and filled by PermissionsHelper.GetPermissionsStructure.
 */
using System.Collections.Generic;

namespace EvneNo.Server.Data.Security
{
	public class CategoryMetaData : SecureItemInfo<PermissionCategory>
	{
		public CategoryMetaData(PermissionCategory value, PermissionDescriptionAttribute description)
			: base(value, description)
		{
			Categories = new List<CategoryMetaData>();
			Permissions = new List<PermissionMetaData>();
		}
		
		public List<CategoryMetaData> Categories { get; private set; }
		public List<PermissionMetaData> Permissions { get; private set; }
	}
}
