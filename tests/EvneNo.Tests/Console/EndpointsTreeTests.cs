/*
 * Integration tests of the Endpoints tree and its dialogs. Endpoints, IPs, tags and permissions
 * are inserted straight into the site's PostgreSQL database with Npgsql. The tree's NodeLoad,
 * drag-and-drop and page methods are then called through an admin ConsoleClient. Each test checks
 * the JSON answers and counts the rows that result. Node ids take the forms checked in the last
 * test: "e<endpoint>#<parent tag>", a type letter plus a tag id, "0" for All Endpoints, and
 * "root". Every name carries a random eight-character suffix so tests on the shared database do
 * not collide.
 */
using System;
using System.Configuration;
using System.Data.Common;
using System.Linq;
using EvneNo.Console.Processing.EndpointsData;
using EvneNo.Console.Web;
using EvneNo.Server.Data.Tags;
using Newtonsoft.Json.Linq;
using Npgsql;
using Xunit;

namespace EvneNo.Tests.Console
{
    /// <summary>
    /// The Endpoints section's tree (Controls/EndpointsTree) and its dialogs, on endpoints and tags put into the
    /// site's database.
    /// </summary>
    [Collection("Console")]
    public class EndpointsTreeTests
    {
        private const string Page = "Default.aspx";
        private readonly ConsoleSite site;
        private readonly ConsoleClient client;
        /// <summary>
        /// xUnit builds an instance per test, so each test gets its own suffix and a fresh admin
        /// login.
        /// </summary>
        private readonly string name = Guid.NewGuid().ToString("N").Substring(0, 8);

        public EndpointsTreeTests(ConsoleSite site)
        {
            this.site = site;
            client = site.NewClient().Login("admin", "admin");
        }

        /// <summary>
        /// Opens a new connection per call to the configured database with "_site" appended; for
        /// example, "evneno" becomes "evneno_site". ExecuteScalar answers the first column of the
        /// first row, which is how RETURNING Id values come back.
        /// </summary>
        private static object Sql(string sql)
        {
            var connection = new DbConnectionStringBuilder { ConnectionString = ConfigurationManager.ConnectionStrings["EvneNo"].ConnectionString };
            connection["Database"] += "_site";
            using (var db = new NpgsqlConnection(connection.ConnectionString))
            using (var command = new NpgsqlCommand(sql, db))
            {
                db.Open();
                return command.ExecuteScalar();
            }
        }

        /// <summary>
        /// The address must have four dot-separated parts; each becomes one octet column.
        /// </summary>
        private static int Endpoint(string name, string ip = "192.168.0.1", int state = 0)
        {
            int id = (int)Sql(string.Format("INSERT INTO Endpoints (Name, State) VALUES ('{0}', {1}) RETURNING Id", name, state));
            var octets = ip.Split('.');
            Sql(string.Format("INSERT INTO EndpointsIps (EndpointId, Octet1, Octet2, Octet3, Octet4) VALUES ({0}, {1})", id, string.Join(", ", octets)));
            return id;
        }

        /// <summary>A top tag with the administrators' permissions on it.</summary>
        private static int Tag(string name, TagType type = TagType.Simple, int permissions = 7)
        {
            // Permissions rows are (RoleId, tag id, 1, level); the tests use 7 for full rights, 1
            // for view only and 0 for none.
            int id = (int)Sql(string.Format("INSERT INTO Tags (Name, Type) VALUES ('{0}', {1}) RETURNING Id", name, (int)type));
            Sql(string.Format("INSERT INTO Permissions SELECT RoleId, {0}, 1, {1} FROM Roles WHERE RoleName = 'Administrator'", id, permissions));
            return id;
        }

        /// <summary>
        /// Without a user, the admin client loads the node; the filter travels in the extra
        /// parameters.
        /// </summary>
        private JArray Nodes(string node, string filter = "", ConsoleClient user = null)
        {
            JObject answer = (user ?? client).Ajax(Page, "endpointsTreeControl$tree", "NodeLoad", new { filter }, "node", node);
            Assert.True((bool)answer["success"], (string)answer["errorMessage"]);
            return (JArray)answer["data"];
        }

        private JObject Drop(string nodeId, string oldParentId, string newParentId, bool copy)
        {
            // One element is dropped with its old parent; copy false moves it instead of adding
            // it.
            return client.AjaxMethod(Page, "Endpoints.NodesDrop", new object[] { new[] { new { NodeId = nodeId, OldParentId = oldParentId } }, newParentId, copy });
        }

        private static long Count(string sql)
        {
            // PostgreSQL's COUNT is bigint, hence the long cast.
            return (long)Sql("SELECT COUNT(*) FROM " + sql);
        }

        [Fact]
        public void TreeShowsTagsAndEndpointsAndSearches()
        {
            // State 4 is what the tree later shows with the remove icon.
            int removed = Endpoint("srch-" + name, state: 4);
            Endpoint("out-srch-" + name);
            int tag = Tag("ip-" + name, TagType.IPRange);
            Sql(string.Format("INSERT INTO TagsEndpoints VALUES ({0}, {1})", tag, removed));
            // a user whose role may view that tag alone
            Sql("INSERT INTO Memberships (ApplicationName, UserName, PasswordHash, PasswordSalt) SELECT ApplicationName, 'v" + name
                + "', PasswordHash, PasswordSalt FROM Memberships WHERE UserName = 'admin'");
            // One statement creates the role, gives it view level 1 on the tag, and puts the new
            // user in the role.
            Sql("WITH r AS (INSERT INTO Roles (ApplicationName, RoleName) VALUES ('/', 'r" + name + "') RETURNING RoleId), p AS (INSERT INTO Permissions"
                + " SELECT RoleId, " + tag + ", 1, 1 FROM r) INSERT INTO UsersInRoles SELECT Id::text, RoleId FROM Memberships, r WHERE UserName = 'v" + name + "'");

            JArray top = Nodes("root");
            Assert.Contains(top, n => (string)n["id"] == "0" && (string)n["text"] == "All Endpoints");
            Assert.Contains(top, n => (string)n["id"] == "i" + tag && (string)n["iconCls"] == "iconTagIPRange");
            JToken inTag = Nodes("i" + tag).Single();
            // An endpoint listed under a tag carries that tag's id after "#".
            Assert.Equal("e" + removed + "#" + tag, (string)inTag["id"]);
            Assert.Equal("iconEndpointRemove", (string)inTag["iconCls"]);
            Assert.Contains(Nodes("0"), n => (string)n["text"] == "srch-" + name);

            // The filter is upper-case while the names are lower-case.
            Assert.Equal(2, Nodes("root", "RCH-" + name).Count);
            ConsoleClient viewer = site.NewClient().Login("v" + name, "admin");
            Assert.Equal("i" + tag, (string)Nodes("root", user: viewer).Single()["id"]);
            JToken found = Nodes("root", "RCH-" + name, viewer).Single();
            // The viewer finds the endpoint under All Endpoints ("#0") but may not drag it.
            Assert.Equal("e" + removed + "#0", (string)found["id"]);
            Assert.False((bool)found["allowDrag"]);
        }

        [Fact]
        public void EndpointsAndTagsAreDroppedAddedAndRemoved()
        {
            int endpoint = Endpoint("drop-" + name), other = Endpoint("add-" + name);
            int first = Tag("first-" + name), second = Tag("second-" + name);
            string tagsOf = "TagsEndpoints WHERE EndpointId = " + endpoint + " AND TagId = ";

            // Copying from All Endpoints adds one TagsEndpoints row.
            Assert.True((bool)Drop("e" + endpoint + "#0", "0", "t" + first, true)["success"]);
            Assert.Equal(1, Count(tagsOf + first));
            // Moving (copy false) removes the link to the first tag.
            JObject moved = Drop("e" + endpoint + "#" + first, "t" + first, "t" + second, false);
            Assert.Equal("e" + endpoint + "#" + second, (string)moved["data"][0]["oldNodeId"]);
            Assert.Equal(0, Count(tagsOf + first));

            // Nesting a tag drops its own permission rows; moving it back to root restores full
            // rights (7).
            Drop("t" + second, "root", "t" + first, false);
            Assert.Equal(first, (int)Sql("SELECT ParentId FROM Tags WHERE Id = " + second));
            Assert.Equal(0, Count("Permissions WHERE Type = 1 AND PermissionId = " + second));
            Drop("t" + second, "t" + first, "root", false);
            Assert.Equal(1, Count("Permissions WHERE Type = 1 AND Value = 7 AND PermissionId = " + second));

            Assert.True((bool)client.AjaxMethod(Page, "Endpoints.AddToTag", new object[] { "e" + other + "#0", new[] { "t" + first } })["data"]);
            Assert.Equal(1, Count("TagsEndpoints WHERE EndpointId = " + other + " AND TagId = " + first));
            Assert.True((bool)client.AjaxMethod(Page, "Endpoints.AddToTag", new object[] { "e" + other + "#0", new[] { "t" + first, "t" + second } })["data"]);
            // Adding to both tags succeeds although the endpoint was already in the first one.
            Assert.Equal(1, Count("TagsEndpoints WHERE EndpointId = " + other + " AND TagId = " + second)); // though it was in the first one already
            Assert.True((bool)client.AjaxMethod(Page, "Endpoints.RemoveFromTag", new object[] { new[] { new { Id = "e" + endpoint + "#" + second, ParentId = "t" + second } } })["data"]);
            Assert.Equal(0, Count(tagsOf + second));
            int nested = (int)Sql("INSERT INTO Tags (Name, ParentId) VALUES ('nested-" + name + "', " + first + ") RETURNING Id");
            Sql(string.Format("INSERT INTO TagsEndpoints VALUES ({0}, {1})", nested, other));
            // Removing a tag also removes its nested tags and the endpoint links of both.
            Assert.True((bool)client.AjaxMethod(Page, "Endpoints.RemoveTag", new[] { "t" + first })["data"]);
            Assert.Equal(0, Count("TagsEndpoints WHERE TagId IN (" + first + ", " + nested + ")"));
            Assert.Equal(0, Count("Tags WHERE Id = " + nested));
        }

        [Fact]
        public void TagThatAnEndpointRegistersWithIsShownToTheAdministrators()
        {
            // The last argument names the tag the endpoint registers with.
            PoliciesTests.Service().RequestGuid("reg-" + name, null, null, null, "regtag-" + name);

            Assert.Contains(Nodes("root"), n => (string)n["text"] == "regtag-" + name);
        }

        [Fact]
        public void DropNeedsPermissionsOnTheTargetNoGreaterThanTheElements()
        {
            int endpoint = Endpoint("perm-" + name);
            int none = Tag("none-" + name, permissions: 0), viewOnly = Tag("view-" + name, permissions: 1), all = Tag("all-" + name);

            // A target with level 0 refuses the drop.
            Assert.Equal("You do not have enough permissions for the target node.", (string)Drop("e" + endpoint + "#0", "0", "t" + none, true)["errorMessage"]);
            // A view-only tag cannot go into a full-rights tag, but the reverse drop succeeds.
            Assert.Equal("An element cannot be dropped to the node in which it has greater permissions.",
                (string)Drop("t" + viewOnly, "root", "t" + all, false)["errorMessage"]);
            Assert.True((bool)Drop("t" + all, "root", "t" + viewOnly, false)["success"]);
            // A simple tag addressed with the "i" prefix answers null data.
            Assert.Equal(JTokenType.Null, Drop("e" + endpoint + "#0", "0", "i" + all, true)["data"].Type);
        }

        [Fact]
        public void EndpointsAreRemovedAtOnceOrByTheServerService()
        {
            int free = Endpoint("free-" + name), withData = Endpoint("data-" + name), inLdap = Endpoint("ldap-" + name);
            // generate_series gives the endpoint 10000 log rows.
            Sql(string.Format("INSERT INTO LogData (EndpointId, Message) SELECT {0}, 'line ' || n FROM generate_series(1, 10000) n", withData));
            Sql(string.Format("INSERT INTO TagsEndpoints VALUES ({0}, {1})", Tag("ldaptag-" + name, TagType.LdapQuery), inLdap));
            Func<int, int> canRemove = id => (int)client.AjaxMethod(Page, "Endpoints.CanRemoveEndpoints", new object[] { new[] { "e" + id + "#0" } })["data"];
            Func<int, int> remove = id => (int)client.AjaxMethod(Page, "Endpoints.RemoveEndpoints", new object[] { new[] { new { First = "e" + id + "#0", Second = name } } })["data"];

            // The answers are 1 for a free endpoint, 2 for one with data and 0 for one in an LDAP
            // query tag.
            Assert.Equal(new[] { 1, 2, 0 }, new[] { canRemove(free), canRemove(withData), canRemove(inLdap) });
            Assert.Equal(1, remove(free));
            Assert.Equal(0, Count("Endpoints WHERE Id = " + free));
            // An endpoint with data is not deleted; it is set to state 4 and a type 64 service job
            // is queued carrying the Second value.
            Assert.Equal(2, remove(withData));
            Assert.Equal(4, (int)Sql("SELECT State FROM Endpoints WHERE Id = " + withData));
            Assert.Equal(1, Count("ServiceJobs WHERE Type = 64 AND Info = '" + name + "'"));
        }

        [Fact]
        public void TagsAreCreatedAndEditedInTheDialog()
        {
            int inRange = Endpoint("range-" + name, "10.77.0.5");
            // Modes as used here: "0" creates a top tag, "1" creates one under the tag in data,
            // and "2" edits that tag.
            Func<string, string, string, string, string, JObject> ok = (mode, data, tagName, type, query) => client.Ajax(Page, "editTag$okButton", "Click", new { data },
                "editTag$mode", mode, "editTag$nameTextField", tagName, "editTag$typeComboBox", type, "editTag$queryTextField", query);

            Assert.True((bool)ok("0", "", "simple-" + name, "0", "")["success"]);
            int simple = (int)Sql("SELECT Id FROM Tags WHERE Name = 'simple-" + name + "'");
            Assert.Equal(1, Count("Permissions WHERE Type = 1 AND Value = 7 AND PermissionId = " + simple));
            // An empty name fails.
            Assert.Equal("The operation was not successful.", (string)ok("0", "", "", "0", "")["errorMessage"]);
            Assert.Equal("The IP Range syntax is invalid.", (string)ok("0", "", "bad-" + name, "1", "10.77.0.x")["errorMessage"]);
            Assert.True((bool)ok("1", "t" + simple, "nested-" + name, "0", "")["success"]);
            Assert.Equal(simple, (int)Sql("SELECT ParentId FROM Tags WHERE Name = 'nested-" + name + "'"));

            JObject shown = client.Ajax(Page, "editTag$dialog", "BeforeShow", new { data = "t" + simple }, "editTag$mode", "2");
            Assert.Contains("typesStore.loadData([{\"Name\":\"Simple\",\"Value\":0},{\"Name\":\"IP Range\",\"Value\":1}", string.Join(" ", shown["scripts"].Select(script => (string)script)));
            Assert.True((bool)ok("2", "t" + simple, "range-" + name, "1", "10.77.0.1-10.77.0.9")["success"]);
            Assert.Equal(1, Count("Tags WHERE Type = 1 AND Query = '10.77.0.1-10.77.0.9' AND Name = 'range-" + name + "' AND Id = " + simple));
            // Saving the IP range links the endpoint that falls in it.
            Assert.Equal(1, Count("TagsEndpoints WHERE TagId = " + simple + " AND EndpointId = " + inRange));
        }

        [Fact]
        public void EndpointIsEditedInTheDialog()
        {
            int endpoint = Endpoint("edit-" + name, "10.88.0.1");
            int tag = (int)Sql("INSERT INTO Tags (Name, Type, Query) VALUES ('" + name + "', 1, '10.88.1.0-10.88.1.255') RETURNING Id");

            JObject shown = client.Ajax(Page, "editEndpoint$dialog", "BeforeShow", new { data = "e" + endpoint + "#0" });
            // The dialog lists the endpoint's current address with Value 0.
            Assert.Contains("editEndpoint_ipsStore.loadData([{\"Name\":\"10.88.0.1\",\"Value\":0}]);", shown["scripts"].Select(s => (string)s));
            JObject saved = client.Ajax(Page, "editEndpoint$okButton", "Click", new { data = "e" + endpoint + "#0" }, "editEndpoint$nameTextField", "edited-" + name,
                "editEndpoint$ipsMultiSelect", "10.88.1.7", "editEndpoint$macsMultiSelect", "00-0A-0B-0C-0D-0E");
            Assert.Equal("1", (string)saved["extraParamsResponse"]["reload"]);

            // After a save, State is 1, and the new address falls into the range tag, which then
            // links the endpoint.
            Assert.Equal(1, Count("Endpoints WHERE State = 1 AND Name = 'edited-" + name + "' AND Id = " + endpoint));
            Assert.Equal(1, Count("EndpointsIps WHERE Octet4 = 7 AND EndpointId = " + endpoint));
            // The MAC is stored as bytes; "\\x" in C# becomes PostgreSQL's \x hex literal.
            Assert.Equal(1, Count("EndpointsMacs WHERE Mac = '\\x000a0b0c0d0e' AND EndpointId = " + endpoint));
            Assert.Equal(1, Count("TagsEndpoints WHERE TagId = " + tag + " AND EndpointId = " + endpoint));
        }

        [Fact]
        public void SearchNowIsScheduledAndCancelled()
        {
            int endpoint = Endpoint("now-" + name);
            Func<string, JObject> searchNow = stopTask => client.Ajax(Page, "searchNow$okButton", "Click", new { data = "e" + endpoint + "#0" },
                "searchNow$taskSettings$stopTaskComboBox", stopTask);
            string policies = "PolicyAssociations JOIN ClientTasksAssociations USING (PolicyId) JOIN ClientTasks ON ClientTasks.Id = ClientTaskId"
                + " WHERE ClientTasks.Type = 2 AND ElementId = " + endpoint;

            // A second request with stopTask "0" is refused while one is pending; with "1" it
            // succeeds, and only one search-now policy remains.
            Assert.True((bool)searchNow("0")["success"]);
            Assert.Equal(1, Count(policies));
            Assert.Contains("Another immediate search is scheduled or in progress", (string)searchNow("0")["errorMessage"]);
            Assert.True((bool)searchNow("1")["success"]);
            Assert.Equal(1, Count(policies));

            Assert.True((bool)client.AjaxMethod(Page, "Endpoints.CancelSearchNow", new[] { "e" + endpoint + "#0" })["data"]);
            Assert.Equal(0, Count(policies));
            // Once nothing is scheduled, cancelling answers false.
            Assert.False((bool)client.AjaxMethod(Page, "Endpoints.CancelSearchNow", new[] { "e" + endpoint + "#0" })["data"]);
        }

        [Fact]
        public void NodeIdsNameTheNodeTypes()
        {
            int id;
            // The tag part after "#" is not returned; only the endpoint id comes back.
            Assert.Equal(NodeType.Endpoint, NodesIdsHelper.ParseNodeId(NodesIdsHelper.GenerateEndpointNodeId(12, 3), out id));
            Assert.Equal(12, id);
            Assert.Equal(NodeType.SimpleTag, NodesIdsHelper.ParseNodeId(NodesIdsHelper.GenerateTagNodeId(4, TagType.Regular), out id));
            Assert.Equal(new[] { "i4", "l4", "a4" }, new[] { TagType.IPRange, TagType.Ldap, TagType.Auto }.Select(type => NodesIdsHelper.GenerateTagNodeId(4, type)));
            Assert.Equal(NodeType.DynamicTag, NodesIdsHelper.ParseNodeId("l4", out id));
            Assert.Equal(NodeType.AllEndpoints, NodesIdsHelper.ParseNodeId("0", out id));
            Assert.Equal(NodeType.Root, NodesIdsHelper.ParseNodeId("root", out id));
            // Each is invalid: no id, no "#" part, or an unknown prefix.
            Assert.All(new[] { "e#3", "e12", "x1" }, value => Assert.Equal(NodeType.Invalid, NodesIdsHelper.ParseNodeId(value, out id)));
            // Mixing an endpoint and a tag in one selection is invalid.
            Assert.False(NodesIdsHelper.BuildNodesState("e1#0,t2").IsValid);
            // Only the endpoint ids are kept; the parent parts after "#" are dropped.
            Assert.Equal(new[] { 1, 2 }, NodesIdsHelper.BuildNodesState("e1#0,e2#5").Nodes);
        }
    }
}
