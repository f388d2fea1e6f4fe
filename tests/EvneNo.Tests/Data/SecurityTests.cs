/*
 * Checks the permission catalogue, role permissions stored in the database, and lockout in the
 * membership provider. The role test creates a role under a fresh application name, reads its id
 * back, adds a parent and child tag, grants one code permission and one tag permission, then
 * reloads the role's permissions through PermissionsHelper. The membership test drives a provider
 * limited to two bad attempts through a success, two failures, lockout, unlock and a password
 * change.
 */
using System;
using System.Collections.Specialized;
using System.Data;
using System.Linq;
using System.Web.Security;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.SqlBuilder;
using Xunit;

namespace EvneNo.Tests.Data
{
    public class SecurityTests
    {
        [Fact]
        public void PermissionsStructureListsEachPermissionOnceUnderItsCategory()
        {
            var permissions = PermissionsHelper.GetPermissionsStructure().Categories.SelectMany(c => c.Permissions).ToList();

            // Distinct counts enum members sharing a value once, so every distinct Permission
            // value must appear exactly once across all categories.
            Assert.Equal(Enum.GetValues(typeof(Permission)).Cast<Permission>().Distinct().Count(), permissions.Count);
            Assert.Equal("Exclude Data from Import", permissions.Single(p => p.Value == Permission.ModifyImportSettings).Description.Title);
        }

        private static int InsertTag(DataHelper db, int? parentId)
        {
            // True makes the insert end with SELECT SCOPE_IDENTITY(), as SqlBuilderTests shows, so
            // ExecuteIntScalar returns the new tag's id; the GUID keeps tag names unique between
            // runs.
            var insert = new SqlInsert(DbSchema.Tags, true);
            if (parentId != null)
                insert.AddField(DbSchema.Tags.ParentId, parentId.Value);
            insert.AddField(DbSchema.Tags.Name, "tag " + Guid.NewGuid());
            insert.AddField(DbSchema.Tags.Type, 0);
            return db.ExecuteIntScalar(insert);
        }

        [Fact]
        public void RolePermissionsHoldItsCodePermissionsAndItsTagsPermissionsDownTheTree()
        {
            // A fresh application name holds only the role created here, so the first row of
            // Sec_GetAllRoles is that role and column 1 its id.
            var application = "/tests " + Guid.NewGuid();
            Guid roleId;
            int parent, child;
            using (var db = new DataHelper())
            {
                db.ExecuteStoredProcedureIntScalar("Sec_CreateRole", "Auditors", application);
                using (var reader = new RowReader("Sec_GetAllRoles", CommandBehavior.Default, db, application))
                {
                    Assert.True(reader.Read());
                    roleId = reader.GetGuid(1);
                }

                parent = InsertTag(db, null);
                child = InsertTag(db, parent);
                // Only ExcludeData is granted; the checks below expect ModifyImportSettings to
                // pass as well and DataPurge to fail.
                PermissionsHelper.SetCodePermission(db, roleId, Permission.ExcludeData, true);
                // ViewMasked is set on the parent only; the child tag is expected to resolve to
                // View through the tree, and View is also the role's minimal tag permission.
                PermissionsHelper.SetTagPermission(db, roleId, parent, TagPermissions.ViewMasked);
            }

            var infos = PermissionsHelper.GetRolePermissions(roleId);
            Assert.True(infos.Check(Permission.ModifyImportSettings));
            Assert.False(infos.Check(Permission.DataPurge));
            Assert.Equal(TagPermissions.View, infos.Check(child));
            Assert.Equal(TagPermissions.None, infos.Check(MatchesPermission.FullMatches));
            Assert.Equal(TagPermissions.View, infos.GetMinimalTagPermissions());
        }

        [Fact]
        public void MembershipLocksOutAfterFailedLogins()
        {
            var provider = new DbMembershipProvider();
            // With maxInvalidPasswordAttempts at 2, one wrong password leaves the account open and
            // the second locks it, after which even the right password is refused.
            provider.Initialize("test", new NameValueCollection { { "applicationName", "/lockout" }, { "maxInvalidPasswordAttempts", "2" } });
            var name = "user" + Guid.NewGuid().ToString("N");
            MembershipCreateStatus status;
            provider.CreateUser(name, "right", null, null, null, true, null, out status);
            Assert.Equal(MembershipCreateStatus.Success, status);

            Assert.True(provider.ValidateUser(name, "right"));
            Assert.False(provider.ValidateUser(name, "wrong"));
            Assert.False(provider.GetUser(name, false).IsLockedOut);
            Assert.False(provider.ValidateUser(name, "wrong"));
            Assert.True(provider.GetUser(name, false).IsLockedOut);
            Assert.False(provider.ValidateUser(name, "right"));

            Assert.True(provider.UnlockUser(name));
            // ChangePassword takes the current password and is expected to work once the account
            // is unlocked.
            Assert.True(provider.ChangePassword(name, "right", "new"));
            Assert.True(provider.ValidateUser(name, "new"));
        }
    }
}
