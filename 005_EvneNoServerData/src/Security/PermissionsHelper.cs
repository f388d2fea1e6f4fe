/*
 * Reads, writes and checks role and user permissions through named stored procedures via
 * DataHelper. Code permissions are Permission numbers stored as 1 or 0, and tag permissions are
 * TagPermissions masks keyed by tag id. GetPermissionsStructure builds the category tree from
 * attributes on the enum fields, GetEndpointsPermissions merges each endpoint's tag grants with
 * the all-endpoints entry, and GetPermissions copies a root tag's grant to every tag below it.
 * Checks for the current user get its id from MembershipHelper and open their own DataHelper.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using EvneNo.Server.Data.SqlBuilder;
using System.Data;
using System.Reflection;
using EvneNo.Config;
using EvneNo.Server.Data;

namespace EvneNo.Server.Data.Security
{
	public static class PermissionsHelper
	{
		/// <summary>
		/// The database has to provide each procedure with the parameter order used at its call
		/// site below.
		/// </summary>
		private const string SpAssignAllPermissionsToAdmin = "Sec_AssignAllPermissionsToAdmin";
		private const string SpRemoveUnusedPermissions = "Sec_RemoveUnusedPermissions";
		private const string SpGetRolePermissions = "Sec_GetRolePermissions";
		private const string SpGetUserPermissions = "Sec_GetUserPermissions";
		private const string SpSetPermission = "Sec_SetPermission";
		private const string SpSetPermissionByRoleName = "Sec_SetPermissionByRoleName";
		private const string SpGetPermission = "Sec_GetPermission";

		/// <summary>
		/// Tag id 0 stands for all endpoints: its grant is ORed into every endpoint in
		/// GetEndpointsPermissions and is passed to the admin and cleanup procedures.
		/// </summary>
		public const int AllEndpointsPermissionId = 0;

		/// <summary>
		/// Returns the first PermissionDescriptionAttribute found on any public static field whose
		/// value equals value, or null when none has one. Equals compares the boxed enum values, so
		/// the match is by number and not by name.
		/// </summary>
		internal static PermissionDescriptionAttribute GetDescription<T>(T value)
		{
			// aliases share a value: the description stands on one of the fields of that value
			var attributes = value.GetType().GetFields(BindingFlags.Public | BindingFlags.Static)
				.Where(field => field.GetValue(null).Equals(value))
				.SelectMany(field => field.GetCustomAttributes(typeof(PermissionDescriptionAttribute), false)).ToArray();

			return attributes.Length > 0 ? (PermissionDescriptionAttribute)attributes[0] : null;
		}

		/// <summary>
		/// Builds a tree under an undescribed root; a parent node is created on demand and kept in
		/// categoryByValue, so enum order does not matter. Example: if category B with parent A
		/// comes before A, B creates A's node and joins it; when A's turn comes, TryGetValue finds
		/// that node, so A keeps B as a child.
		/// </summary>
		public static CategoryMetaData GetPermissionsStructure()
		{
			var rootCategory = new CategoryMetaData(PermissionCategory.None, null);
			var categoryByValue = new Dictionary<PermissionCategory, CategoryMetaData>();

			foreach (PermissionCategory value in Enum.GetValues(typeof (PermissionCategory)))
			{
				var descriptionAttribute = GetDescription(value);
				if (descriptionAttribute == null)
				{
					continue;
				}

				CategoryMetaData categoryMetaData;
				if (!categoryByValue.TryGetValue(value, out categoryMetaData) || categoryMetaData == null)
				{
					categoryMetaData = new CategoryMetaData(value, descriptionAttribute);
					categoryByValue[value] = categoryMetaData;
				 }

				// A category whose parent is None goes straight under the root and needs no parent
				// node.
				if (descriptionAttribute.Category == PermissionCategory.None)
				{
					rootCategory.Categories.Add(categoryMetaData);
					continue;
				}

				CategoryMetaData parentMetaData;
				if (!categoryByValue.TryGetValue(descriptionAttribute.Category, out parentMetaData) || parentMetaData == null)
				{
					parentMetaData = new CategoryMetaData(descriptionAttribute.Category, GetDescription(descriptionAttribute.Category));
					categoryByValue[descriptionAttribute.Category] = parentMetaData;
				}

				parentMetaData.Categories.Add(categoryMetaData);
			}

			// Distinct drops alias duplicates, since GetValues lists an aliased value once per
			// name and each permission must be added only once.
			foreach (Permission value in Enum.GetValues(typeof(Permission)).Cast<Permission>().Distinct())
			{
				var descriptionAttribute = GetDescription(value);
				if (descriptionAttribute == null)
				{
					continue;
				}

				CategoryMetaData categoryMetaData;
				if (!categoryByValue.TryGetValue(descriptionAttribute.Category, out categoryMetaData) || categoryMetaData == null)
				{
					// A permission whose Category has no node, being neither a described category
					// nor a parent of one, stops the whole build.
					throw new ApplicationException(string.Format("Invalid category for permission: '{0}'", value));
				}

				categoryMetaData.Permissions.Add(new PermissionMetaData(value, descriptionAttribute));
			}

			return rootCategory;
		}

		/// <summary>
		/// Numbers that EnumUtility.IsDefined rejects throw before any database call; the flag is
		/// stored as 1 or 0, which GetPermission(Permission) compares with 1.
		/// </summary>
		public static void SetCodePermission(DataHelper db, Guid roleId, Permission permission, bool value)
		{
			if (!EnumUtility.IsDefined(permission))
			{
				throw new ArgumentOutOfRangeException("permission");
			}

			SetPermission(db, roleId, (int)permission, PermissionType.Code, value ? 1 : 0);
		}

		/// <summary>
		/// No range check here: any tag id and mask go straight to SetPermission.
		/// </summary>
		public static void SetTagPermission(DataHelper db, Guid roleId, int permission, TagPermissions value)
		{
			SetPermission(db, roleId, permission, PermissionType.Tag, (int)value);
		}

		/// <summary>
		/// Shared writer for both kinds; the type is passed as its integer so one procedure serves
		/// code and tag permissions.
		/// </summary>
		public static void SetPermission(DataHelper db, Guid roleId, int permission, PermissionType type, int value)
		{
			db.ExecuteStoredProcedure(SpSetPermission, roleId, permission, (int)type, value);
		}

		/// <summary>
		/// Evaluates for the current user: without a user id it returns PermissionInfo.NoPermission
		/// and skips the database; otherwise it opens its own DataHelper rather than using a
		/// caller's.
		/// </summary>
		public static int GetPermission(int permission, PermissionType type)
		{
			var userId = MembershipHelper.GetUserId();
			if (userId == null)
			{
				return PermissionInfo.NoPermission;
			}

			using (var db = new DataHelper())
			{
				return db.ExecuteStoredProcedureIntScalar(SpGetPermission, userId, permission, (int) type);
			}
		}

		/// <summary>
		/// Granted only when the stored value is exactly 1; any other value gives false.
		/// </summary>
		public static bool GetPermission(Permission permission)
		{
			return (GetPermission((int)permission, PermissionType.Code) == 1);
		}

		/// <summary>
		/// Reads the stored integer as a TagPermissions mask with no validation.
		/// </summary>
		public static TagPermissions GetPermission(int permission)
		{
			return (TagPermissions) GetPermission(permission, PermissionType.Tag);
		}

		/// <summary>
		/// Throws SecurityException when the current user's code permission is not 1.
		/// </summary>
		public static void VerifyPermission(Permission permission)
		{
			if (!GetPermission(permission))
			{
				throw new SecurityException("The operation is not permitted.");
			}
		}

		/// <summary>
		/// The overloads end in the three-argument version, which replaces a null Authorization
		/// with a new one and treats a null list as every endpoint in TagsEndpoints.
		/// </summary>
		public static EndpointsPermissionsList GetEndpointsPermissions(IEnumerable<int> list)
		{
			return GetEndpointsPermissions((Authorization)null, list);
		}

		public static EndpointsPermissionsList GetEndpointsPermissions(Authorization auth, IEnumerable<int> list)
		{
			using (var db = new DataHelper())
			{
				return GetEndpointsPermissions(auth, db, list);
			}
		}
		
		public static EndpointsPermissionsList GetEndpointsPermissions(Authorization auth, DataHelper db)
		{
			return GetEndpointsPermissions(auth, db, null);
		}

		public static EndpointsPermissionsList GetEndpointsPermissions(DataHelper db, IEnumerable<int> list)
		{
			return GetEndpointsPermissions(null, db, list);
		}

		/// <summary>
		/// Reads (tag, endpoint) pairs from TagsEndpoints, groups tags by endpoint and ORs each
		/// tag's grant from auth.Infos with the all-endpoints grant; endpoints whose combined mask
		/// is None are left out. Example: endpoint 7 in tags 3 and 5, with grant A on id 0, B on
		/// tag 3 and none on tag 5, yields A|B.
		/// </summary>
		public static EndpointsPermissionsList GetEndpointsPermissions(Authorization auth, DataHelper db, IEnumerable<int> list)
		{
			// An empty list returns at once, so no IN clause with no values is built.
			if (list != null && !list.Any())
			{
				return new EndpointsPermissionsList();
			}

			if (auth == null)
			{
				auth = new Authorization();
			}

			var sql = new SqlSelect(DbSchema.TagsEndpoints);
			sql.AddField(DbSchema.TagsEndpoints.TagId);
			sql.AddField(DbSchema.TagsEndpoints.EndpointId);

			var endpointToTagsMap = new Dictionary<int, List<int>>();

			if (list != null)
			{
				sql.Where.Add(DbSchema.TagsEndpoints.EndpointId, SqlComparisonOperator.In, ValueMode.Raw, list);

				// Listed endpoints are seeded with empty tag lists, so one that belongs to no tag
				// still gets the all-endpoints grant; with a null list only endpoints that have at
				// least one tag row appear.
				foreach (var i in list)
				{
					endpointToTagsMap[i] = new List<int>();
				}
			}

			using (var rdr = new RowReader(sql, db))
			{
				while (rdr.Read())
				{
					var tagId = rdr.GetInt(0);
					var endpointId = rdr.GetInt(1);

					List<int> tagsList;
					// A seeded key holds an empty list and takes the Add branch; only an unseen
					// endpoint gets a new list.
					if (!endpointToTagsMap.TryGetValue(endpointId, out tagsList) || tagsList == null)
					{
						endpointToTagsMap[endpointId] = new List<int> { tagId };
					}
					else
					{
						tagsList.Add(tagId);
					}
				}
			}

			var result = new EndpointsPermissionsList();

			var infos = auth.Infos;
			foreach (var endpointId in endpointToTagsMap.Keys)
			{
				var tags = endpointToTagsMap[endpointId];
				var permissions = infos.Check(AllEndpointsPermissionId);

				foreach (var tagId in tags)
				{
					permissions = permissions | infos.Check(tagId);
				}

				if (permissions != TagPermissions.None)
				{
					result.Add(new EndpointPermissions(endpointId, permissions));
				}
			}

			return result;
		}

		/// <summary>
		/// Loads the rows the stored procedure returns for id, read as permission number, type as a
		/// short and value, then adds inherited tag grants. For each child tag it follows ParentId
		/// links up to the topmost ancestor and, when that root's mask is not None, adds a tag
		/// entry for the child carrying the root's mask. Example: tags 9 to 4 to 1 with a grant on
		/// 1 give 9 and 4 tag 1's mask, while a grant on 4 alone is not passed to 9.
		/// </summary>
		private static PermissionInfoList GetPermissions(object id, string storedProcedure)
		{
			var result = new PermissionInfoList();

			using (var db = new DataHelper())
			{
				// Snapshot isolation makes the permission rows and the tag tree one consistent
				// view; the database has to allow snapshot isolation for this to succeed.
				db.BeginTransaction(IsolationLevel.Snapshot);
				using (var reader = new RowReader(storedProcedure, CommandBehavior.Default, db, id))
				{
					while (reader.Read())
					{
						result.Add(new PermissionInfo(reader.GetInt(0), (PermissionType) reader.GetShort(1), reader.GetInt(2)));
					}
				}
				
				var sql = new SqlSelect(DbSchema.Tags);
				sql.AddField(DbSchema.Tags.Id);
				sql.AddField(DbSchema.Tags.ParentId);
				// Only tags with a parent are loaded, so a root is found when TryGetValue fails
				// for it.
				sql.Where.Add(DbSchema.Tags.ParentId, SqlComparisonOperator.IsNotNull);
				var childParentTags = new Dictionary<int, int>();
				using (var reader = new RowReader(sql, db))
				{
					while (reader.Read())
					{
						childParentTags[reader.GetInt(0)] = reader.GetInt(1);
					}
				}

				foreach (var pair in childParentTags)
				{
					var parentTagId = pair.Value;
					int newParentTagId;
					while (childParentTags.TryGetValue(parentTagId, out newParentTagId))
					{
						parentTagId = newParentTagId;
					}

					var parentTagPermissions = result.Check(parentTagId);
					if (parentTagPermissions != TagPermissions.None)
					{
						result.Add(new PermissionInfo(pair.Key, PermissionType.Tag, (int)parentTagPermissions));
					}
				}

				db.CommitTransaction();
			}

			return result;
		}

		public static PermissionInfoList GetRolePermissions(Guid id)
		{
			return GetPermissions(id, SpGetRolePermissions);
		}

		public static PermissionInfoList GetUserPermissions(string id)
		{
			return GetPermissions(id, SpGetUserPermissions);
		}

		/// <summary>
		/// Like SetPermissionForAdmin, but passes null where that method passes
		/// RolesApplicationName.
		/// </summary>
		public static void SetPermissionForAllAdmin(DataHelper db, int permission, PermissionType type)
		{
			db.ExecuteStoredProcedure(SpSetPermissionByRoleName, null, MembershipHelper.RoleAdministrator, permission, (int) type, TagPermissions.All);
		}

		public static void SetPermissionForAdmin(DataHelper db, int permission, PermissionType type)
		{
			db.ExecuteStoredProcedure(SpSetPermissionByRoleName, MembershipHelper.RolesApplicationName, MembershipHelper.RoleAdministrator, permission, (int)type, TagPermissions.All);
		}

		/// <summary>
		/// Passes the highest code permission number, the grant values for each kind (1 for code,
		/// TagPermissions.All for tags), both type numbers and the all-endpoints id.
		/// </summary>
		internal static void AssignAllPermissionsToAdmin(DataHelper db)
		{
			db.ExecuteStoredProcedure(SpAssignAllPermissionsToAdmin, MembershipHelper.RolesApplicationName,
			                          MembershipHelper.RoleAdministrator, GetMaxCodePermission(), 1, (int)TagPermissions.All, (int)PermissionType.Code, (int)PermissionType.Tag, AllEndpointsPermissionId);
		}

		private static int GetMaxCodePermission()
		{
			// The cast works because GetValues returns an array of the enum type, which the
			// runtime lets be viewed as int[] when the underlying type is int.
			return ((int[])Enum.GetValues(typeof(Permission))).Max();
		}

		/// <summary>
		/// Returns a deferred cleanup action; GetMaxCodePermission is evaluated each time the
		/// action runs, not when it is created.
		/// </summary>
		public static Action<DataHelper> GetRegenerator()
		{
			return (db) =>
			       	{
						db.ExecuteStoredProcedure(SpRemoveUnusedPermissions, GetMaxCodePermission(), (int)PermissionType.Code, (int)PermissionType.Tag, AllEndpointsPermissionId);
			       	};
		}

		/// <summary>
		/// Returns on the first Permission that both passes filter and passes auth.Check; aliased
		/// values are tested once per name, which only repeats work.
		/// </summary>
		public static bool HasAnyOfPermissions(Authorization auth, Func<Permission, bool> filter)
		{
			if (auth == null)
			{
				throw new ArgumentNullException("auth", "auth is null.");
			}

			if (filter == null)
			{
				throw new ArgumentNullException("filter", "filter is null.");
			}

			foreach (Permission value in Enum.GetValues(typeof(Permission)))
			{
				if (!filter(value))
				{
					continue;
				}

				if (auth.Check(value))
				{
					return true;
				}
			}

			return false;
		}

		public static bool IsManageUsersPermission(Permission permission)
		{
			return IsManageUsersPermission(permission, false);
		}

		/// <summary>
		/// AnyPermission, RemoveUser, ChangePassword and RecoverPassword always count; AssignRole
		/// counts only when includeAssignRole is true.
		/// </summary>
		public static bool IsManageUsersPermission(Permission permission, bool includeAssignRole)
		{
			var result = (permission == Permission.AnyPermission ||
						  permission == Permission.RemoveUser ||
						  permission == Permission.ChangePassword ||
						  permission == Permission.RecoverPassword);
			if (result)
			{
				return true;
			}

			return includeAssignRole && permission == Permission.AssignRole;
		}

		/// <summary>
		/// When the provider cannot manage users only AssignRole is checked; otherwise any
		/// manage-users permission, AssignRole included, is enough.
		/// </summary>
		public static bool CanManageUsers(Authorization auth)
		{
			if (MembershipHelper.MembershipProvider.CanManageUsers)
			{
				return HasAnyOfPermissions(auth, p => IsManageUsersPermission(p, true));
			}
			else
			{
				return auth.Check(Permission.AssignRole);
			}
		}

		/// <summary>
		/// Permissions outside the manage-users set, AssignRole among them, throw
		/// ApplicationException first; with a provider that cannot manage users the call always
		/// throws SecurityException, even for a user holding the permission.
		/// </summary>
		public static void VerifyManageUsersPermission(Permission permission)
		{
			if (!IsManageUsersPermission(permission))
			{
				throw new ApplicationException("The permission is not one of the manage users permissions.");
			}
			if (MembershipHelper.MembershipProvider.CanManageUsers)
			{
				VerifyPermission(permission);
			}
			else
			{
				throw new SecurityException("The operation is not permitted.");
			}
		}
		/// <summary>
		/// RenameTag counts only when includeRename is set; otherwise any one of the three create
		/// permissions is enough.
		/// </summary>
		public static bool HasTagEditPermission(Authorization auth, bool includeRename)
		{
			if (includeRename && auth.Check(Permission.RenameTag))
			{
				return true;
			}

			return auth.Check(Permission.CreateTag) || auth.Check(Permission.CreateTagIP) || auth.Check(Permission.CreateTagLdap);
		}
	}
}
