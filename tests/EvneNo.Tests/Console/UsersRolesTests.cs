/*
 * End-to-end tests drive the console site through a logged-in ConsoleClient. They post Ext-style
 * Ajax events and direct method calls to Default.aspx and assert on the JSON answers and on the
 * rendered page. Helpers chain into scenarios: users are added, given roles, and their permissions
 * are set through the role stores. Tags and endpoints are written straight into the site database
 * so the data selector has something to show. A second group of tests calls the security stored
 * procedures and PermissionsHelper directly. Those tests check that a user's permissions combine
 * across all of its roles.
 */
using System;
using System.Configuration;
using System.Data;
using System.Linq;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Security;
using Newtonsoft.Json.Linq;
using Npgsql;
using Xunit;

namespace EvneNo.Tests.Console
{
    /// <summary>
    /// Every test shares the ConsoleSite fixture of the "Console" collection, so users, roles and
    /// tags made by one test stay visible to the others; each test uses its own names to keep them
    /// apart.
    /// </summary>
    [Collection("Console")]
    public class UsersRolesTests
    {
        private readonly ConsoleSite site;

        public UsersRolesTests(ConsoleSite site)
        {
            this.site = site;
        }

        private ConsoleClient Admin()
        {
            // Each call builds a fresh client and signs in as the built-in admin account, so tests
            // never share a session.
            return site.NewClient().Login("admin", "admin");
        }

        private static JObject AddUser(ConsoleClient client, string name, string password, string confirmation = null)
        {
            // Posts the add-user dialog's OK click with its three field values; when no
            // confirmation is given, the password is reused so the confirmation matches.
            return client.Ajax("Default.aspx", "addUser$okButton", "Click", null, "addUser$nameTextField", name,
                "addUser$passwordTextField", password, "addUser$confirmPasswordTextField", confirmation ?? password);
        }

        private static JObject Users(ConsoleClient client, string filter, int start = 0, int limit = 20)
        {
            // Refreshes the users store with a name filter passed as an extra parameter; start and
            // limit page the result, and the answer carries the full match count in "total" and
            // the page in "data".
            return client.Ajax("Default.aspx", "settingsUsers$usersStore", "refresh", new { filter }, "start", start.ToString(), "limit", limit.ToString());
        }

        private static JObject Roles(ConsoleClient client)
        {
            return client.Ajax("Default.aspx", "settingsRoles$rolesStore", "refresh");
        }

        private static JObject SetUserRole(ConsoleClient client, string user, string role, bool add)
        {
            // Calls the server method directly; add is true to put the user in the role and false
            // to take them out of it.
            return client.AjaxMethod("Default.aspx", "SettingsUsers.UpdateUserInRole", new object[] { user, role, add });
        }

        private static JObject Save(ConsoleClient client, string store, object extraParams, object data)
        {
            // Posts a store's save event; data is serialized to JSON with the
            // Created/Updated/Deleted keys the store expects, and extraParams (for instance the
            // role id) scopes the save.
            return client.Ajax("Default.aspx", store, "save", extraParams, "data", JObject.FromObject(data).ToString());
        }

        /// <summary>
        /// Adds a role and sets its code permissions and its permissions on one tag (0: all endpoints); returns its id.
        /// </summary>
        private static string AddRole(ConsoleClient admin, string name, int tagId, TagPermissions tagPermissions, params Permission[] permissions)
        {
            Assert.True((bool)admin.Ajax("Default.aspx", "addRole$okButton", "Click", null, "addRole$nameTextField", name)["success"]);
            // The add-role answer carries no id, so the id is looked up by name in a fresh roles
            // listing; a duplicate name would make Single throw.
            string id = (string)Roles(admin)["data"].Single(role => (string)role["Name"] == name)["Id"];
            var extraParams = new { id };
            Assert.True((bool)Save(admin, "settingsRoles$permissionsStore", extraParams,
                new { Updated = permissions.Select(p => new { Id = (int)p, Value = true }) })["success"]);
            Assert.True((bool)Save(admin, "settingsRoles$tagsStore", extraParams,
                new { Updated = new[] { new { Id = tagId, Value = (int)tagPermissions } } })["success"]);
            return id;
        }

        private static JArray LoadNodes(ConsoleClient client, string node, string mode, string filter = null)
        {
            JObject answer = client.Ajax("Default.aspx", "dataSelector$treePanel", "NodeLoad", new { mode, filter }, "node", node);
            // The server's errorMessage becomes the assertion text, so a failed node load shows
            // why it failed.
            Assert.True((bool)answer["success"], (string)answer["errorMessage"]);
            return (JArray)answer["data"];
        }

        /// <summary>
        /// A tag (in a parent tag when given) holding a new endpoint, in the site's database; returns the tag's id.
        /// </summary>
        private static int InsertTag(string name, string endpoint, int? parentId = null)
        {
            // The site database name is the configured EvneNo database name with "_site" appended.
            var connection = new NpgsqlConnectionStringBuilder(ConfigurationManager.ConnectionStrings["EvneNo"].ConnectionString);
            connection.Database += "_site";
            using (var db = new NpgsqlConnection(connection.ConnectionString))
            using (var command = new NpgsqlCommand(@"WITH Tag AS (INSERT INTO Tags (ParentId, Name) VALUES (@parent, @name) RETURNING Id),
                Endpoint AS (INSERT INTO Endpoints (Name) VALUES (@endpoint) RETURNING Id),
                Member AS (INSERT INTO TagsEndpoints SELECT Tag.Id, Endpoint.Id FROM Tag, Endpoint)
                SELECT Id FROM Tag", db))
            {
                // A missing parent is sent as DBNull, which makes the tag a top-level tag.
                command.Parameters.AddWithValue("parent", (object)parentId ?? DBNull.Value);
                command.Parameters.AddWithValue("name", name);
                command.Parameters.AddWithValue("endpoint", endpoint);
                db.Open();
                return (int)command.ExecuteScalar();
            }
        }

        [Fact]
        public void AdminAddsListsRemovesUsersAndChangesTheirRoles()
        {
            ConsoleClient admin = Admin();
            // Mismatched confirmation is rejected with a message before any user is created.
            Assert.Equal("The password and its confirmation do not match.", (string)AddUser(admin, "ann", "a1", "a2")["errorMessage"]);
            Assert.True((bool)AddUser(admin, "ann", "a1")["success"]);
            Assert.True((bool)AddUser(admin, "annie", "a1")["success"]);

            // "ANN" matches both ann and annie, so the filter ignores case; total is 2, and start
            // 1 with limit 1 returns only the second match, annie.
            JObject page = Users(admin, "ANN", 1, 1);
            Assert.Equal(2, (int)page["total"]);
            Assert.Equal("annie", (string)page["data"].Single()["Name"]);

            Assert.Empty(admin.AjaxMethod("Default.aspx", "SettingsUsers.GetRolesForUser", new[] { "ann" })["data"]);
            SetUserRole(admin, "ann", "User", true);
            Assert.Equal(new[] { "User" }, admin.AjaxMethod("Default.aspx", "SettingsUsers.GetRolesForUser", new[] { "ann" })["data"].Values<string>());
            SetUserRole(admin, "ann", "User", false);
            Assert.Empty(admin.AjaxMethod("Default.aspx", "SettingsUsers.GetRolesForUser", new[] { "ann" })["data"]);

            // Deleting the built-in admin is refused with a message, while an ordinary user such
            // as annie can be deleted.
            Assert.Equal("The admin user cannot be removed.", (string)Save(admin, "settingsUsers$usersStore", null,
                new { Deleted = new[] { new { Name = "admin", IsAdmin = true } } })["errorMessage"]);
            Assert.True((bool)Save(admin, "settingsUsers$usersStore", null, new { Deleted = new[] { new { Name = "annie", IsAdmin = false } } })["success"]);
            Assert.Equal("ann", (string)Users(admin, "ann")["data"].Single()["Name"]);
            // With no filter and a limit of 1, admin is the first user listed.
            Assert.Equal("admin", (string)Users(admin, null, 0, 1)["data"].Single()["Name"]);
        }

        [Fact]
        public void LockedOutUserIsUnlocked()
        {
            ConsoleClient admin = Admin(), user = site.NewClient();
            AddUser(admin, "lou", "l1");
            // Five wrong passwords lock the account; afterwards even the right password is refused
            // with the locked-out message.
            for (int i = 0; i < 5; i++)
                user.Ajax("Default.aspx", "login$okButton", "Click", null, "login$userNameTextField", "lou", "login$passwordTextField", "wrong");
            Assert.Equal("The account is locked out.", (string)user.Ajax("Default.aspx", "login$okButton", "Click", null,
                "login$userNameTextField", "lou", "login$passwordTextField", "l1")["errorMessage"]);
            Assert.True((bool)Users(admin, "lou")["data"].Single()["IsLocked"]);

            // The unlock button takes the user name as an extra parameter; once it succeeds, Login
            // with the real password must work again.
            Assert.True((bool)admin.Ajax("Default.aspx", "settingsUsers$unlockUserButton", "Click", new { user = "lou" })["success"]);
            user.Login("lou", "l1");
        }

        [Fact]
        public void PasswordIsChangedWithoutTheOldOneOnlyByPermission()
        {
            ConsoleClient admin = Admin();
            AddUser(admin, "dan", "d1");
            AddUser(admin, "eli", "e1");
            // Helpdesk gets only the ChangePassword code permission and no tag permissions.
            AddRole(admin, "Helpdesk", 0, TagPermissions.None, Permission.ChangePassword);
            SetUserRole(admin, "eli", "Helpdesk", true);
            // Changes dan's password on behalf of the given client; the new password is also used
            // as its confirmation.
            Func<ConsoleClient, string, string, JObject> change = (client, oldPassword, password) => client.Ajax("Default.aspx",
                "changePassword$okButton", "Click", new { user = "dan" }, "changePassword$oldPasswordTextField", oldPassword,
                "changePassword$passwordTextField", password, "changePassword$confirmPasswordTextField", password);

            // For admin the change dialog has no old-password field, and admin can set d2 without
            // it.
            Assert.DoesNotContain("changePassword$oldPasswordTextField", admin.Get("Default.aspx"));
            Assert.True((bool)change(admin, string.Empty, "d2")["success"]);
            Assert.False((bool)change(admin, string.Empty, string.Empty)["success"]); // refused, and the password stays d2

            ConsoleClient helpdesk = site.NewClient().Login("eli", "e1");
            // A helpdesk user sees the old-password field and must give dan's current password:
            // empty fails, the stale d1 fails, and d2 succeeds.
            Assert.Contains("changePassword$oldPasswordTextField", helpdesk.Get("Default.aspx"));
            Assert.False((bool)change(helpdesk, string.Empty, "d3")["success"]);
            Assert.False((bool)change(helpdesk, "d1", "d3")["success"]);
            Assert.True((bool)change(helpdesk, "d2", "d3")["success"]);
            // Signing in with d3 proves the helpdesk change took effect.
            site.NewClient().Login("dan", "d3");
        }

        [Fact]
        public void RolesAreAddedGivenPermissionsAndDeleted()
        {
            ConsoleClient admin = Admin();
            string id = AddRole(admin, "Exporters", 0, TagPermissions.ExportMasked, Permission.ExportReports, Permission.ScheduleExport);

            JToken permissions = admin.Ajax("Default.aspx", "settingsRoles$permissionsStore", "refresh", new { id })["data"];
            // Only the two granted code permissions read back as true, and they are listed by
            // display name.
            Assert.Equal(new[] { "Export Reports", "Schedule Export" }, permissions.Where(p => (bool)p["Value"]).Select(p => (string)p["Name"]));
            JToken allEndpoints = admin.Ajax("Default.aspx", "settingsRoles$tagsStore", "refresh", new { id })["data"].First;
            Assert.Equal("All Endpoints", (string)allEndpoints["Name"]);
            // The first tags-store row is the All Endpoints entry (tag 0); its value is the
            // integer stored for TagPermissions.ExportMasked, which the test expects to be 3.
            Assert.Equal(3, (int)allEndpoints["Value"]);

            JToken administrator = Roles(admin)["data"].Single(role => (string)role["Name"] == "Administrator");
            // The Administrator role cannot be deleted, while Exporters can be deleted by name and
            // id.
            Assert.Equal("The Administrator role cannot be removed.", (string)Save(admin, "settingsRoles$rolesStore", null,
                new { Deleted = new[] { administrator } })["errorMessage"]);
            Assert.True((bool)Save(admin, "settingsRoles$rolesStore", null, new { Deleted = new[] { new { Name = "Exporters", IsAdmin = false, Id = id } } })["success"]);
            Assert.DoesNotContain("Exporters", Roles(admin)["data"].Select(role => (string)role["Name"]));
        }

        [Fact]
        public void DataSelectorPicksTagsAndEndpoints()
        {
            int lab = InsertTag("Lab", "LAB-PC");
            int bench = InsertTag("Bench", "BENCH-PC", lab);
            ConsoleClient admin = Admin();
            string administrator = (string)Roles(admin)["data"].Single(role => (string)role["Name"] == "Administrator")["Id"];
            // Gives the Administrator role the value 7 on the new Lab tag, so the admin's tree
            // reflects that tag.
            Save(admin, "settingsRoles$tagsStore", new { id = administrator }, new { Updated = new[] { new { Id = lab, Value = 7 } } });
            admin.Get("Default.aspx");

            // Tree node ids are "t" followed by the tag id; the root lists All Endpoints first,
            // then top-level tags such as Lab.
            JArray root = LoadNodes(admin, "root", "Endpoints");
            Assert.Equal("All Endpoints", (string)root.First["text"]);
            Assert.Contains("t" + lab, root.Select(node => (string)node["id"]));
            JArray inLab = LoadNodes(admin, "t" + lab, "Endpoints");
            // Inside Lab, the child tag Bench comes before the endpoint LAB-PC, and both nodes are
            // checked.
            Assert.Equal(new[] { "Bench", "LAB-PC" }, inLab.Select(node => (string)node["text"]));
            Assert.Equal("t" + bench, (string)inLab.First["id"]);
            Assert.All(inLab, node => Assert.True((bool)node["checked"]));
            // In SimpleTags mode, only the Bench tag is listed under Lab, without endpoints.
            Assert.Single(LoadNodes(admin, "t" + lab, "SimpleTags"));
            // A filter under node "0" searches endpoints by name, and lowercase "bench-" matches
            // BENCH-PC.
            Assert.Equal("BENCH-PC", (string)LoadNodes(admin, "0", "Endpoints", "bench-").Single()["text"]);
        }

        [Fact]
        public void SecondUserSignsInAndSeesOnlyWhatTheRoleAllows()
        {
            int desk = InsertTag("Desk", "DESK-PC");
            ConsoleClient admin = Admin();
            // The role's only tag permission is ViewMasked on the Desk tag, with ManagePolicy as
            // its only code permission.
            AddRole(admin, "Policy makers", desk, TagPermissions.ViewMasked, Permission.ManagePolicy);
            AddUser(admin, "pia", "p1");
            SetUserRole(admin, "pia", "Policy makers", true);

            ConsoleClient user = site.NewClient().Login("pia", "p1");
            string page = user.Get("Default.aspx");
            // The page embeds the user's rights as JSON, and the settings panels render only for
            // users who manage users or roles.
            Assert.Contains("\"ManagePolicies\":1", page);
            Assert.DoesNotContain("id=\"settingsUsersPanel\"", page);
            Assert.DoesNotContain("id=\"settingsRolesPanel\"", page);
            Assert.Contains("id=\"settingsUsersPanel\"", admin.Get("Default.aspx"));

            // Without user-management rights, listing returns nothing and adding users or roles
            // fails.
            Assert.Empty(Users(user, null)["data"]);
            Assert.False((bool)AddUser(user, "zed", "z1")["success"]);
            Assert.False((bool)SetUserRole(user, "pia", "Administrator", true)["success"]);
            // The tree root holds only the Desk tag, the single tag this role can see.
            Assert.Equal("t" + desk, (string)LoadNodes(user, "root", "Endpoints").Single()["id"]);
        }
    }

    /// <summary>
    /// These tests use a fresh application name and user id, so the stored procedures work on rows
    /// that no other test touches.
    /// </summary>
    public class UserPermissionRulesTests
    {
        [Fact]
        public void UserHoldsWhatAnyOfItsRolesAllowsAndOnlyUserManagementPermissionsManageUsers()
        {
            string application = "/rules " + Guid.NewGuid(), user = Guid.NewGuid().ToString();
            using (var db = new DataHelper())
            {
                foreach (string role in new[] { "Exporters", "Viewers" })
                {
                    // Both roles are created in the test application and the user is added to each
                    // of them.
                    db.ExecuteStoredProcedureIntScalar("Sec_CreateRole", role, application);
                    db.ExecuteStoredProcedureIntScalar("Sec_AddUserToRole", user, role, application);
                }
                var roles = new System.Collections.Generic.List<Guid>();
                using (var reader = new RowReader("Sec_GetUserRoles", CommandBehavior.Default, db, user, application))
                    while (reader.Read())
                        roles.Add(reader.GetGuid(1));

                PermissionsHelper.SetCodePermission(db, roles[0], Permission.ExportReports, true);
                PermissionsHelper.SetTagPermission(db, roles[0], 0, TagPermissions.Export);
                PermissionsHelper.SetTagPermission(db, roles[1], 0, TagPermissions.View);
                var infos = PermissionsHelper.GetUserPermissions(user);
                // The user holds ExportOutput after only ExportReports was granted, and the tag
                // permissions from both roles (Export and View) read as NormalUser.
                Assert.True(infos.Check(Permission.ExportOutput));
                Assert.Equal(TagPermissions.NormalUser, infos.Check(0));

                PermissionsHelper.SetCodePermission(db, roles[0], Permission.ExportReports, false);
                PermissionsHelper.SetTagPermission(db, roles[0], 0, TagPermissions.None);
                // Permissions are read again after the change; once role 0 loses its grants, only
                // role 1's View remains.
                infos = PermissionsHelper.GetUserPermissions(user);
                Assert.False(infos.Check(Permission.ExportReports));
                Assert.Equal(TagPermissions.View, infos.Check(0));
                // Permission values outside the enum are rejected.
                Assert.Throws<ArgumentOutOfRangeException>(() => PermissionsHelper.SetCodePermission(db, roles[0], (Permission)99, true));
            }

            // Changing a password without the old one counts as managing users; AssignUserRoles
            // counts only when the second argument is true, and VerifyManageUsersPermission throws
            // ApplicationException for UnlockUser.
            Assert.True(PermissionsHelper.IsManageUsersPermission(Permission.ChangeUserPasswordWithoutOldPwd));
            Assert.False(PermissionsHelper.IsManageUsersPermission(Permission.AssignUserRoles));
            Assert.True(PermissionsHelper.IsManageUsersPermission(Permission.AssignUserRoles, true));
            Assert.Throws<ApplicationException>(() => PermissionsHelper.VerifyManageUsersPermission(Permission.UnlockUser));
        }
    }
}
