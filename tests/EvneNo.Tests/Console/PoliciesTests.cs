/*
 * Tests the console's policy editor end to end against a running site, using both a signed-in
 * ConsoleClient and the site's IManagementService endpoint. Policies are created through the
 * editor dialog's Ajax calls and found again in the policy tree by their suffixed names. Settings,
 * tasks, associations, priorities and drafts are changed through the page. The results are checked
 * in three places: the tree, the site's own database read with raw SQL, and the merged policy XML
 * that the management service returns for a registered endpoint. Tests in the "Console" collection
 * run one at a time, so the tree indexes each test reads stay valid while that test runs.
 */
using System;
using System.Configuration;
using System.Data.Common;
using System.Linq;
using System.ServiceModel;
using EvneNo.ClientSettings.Core;
using EvneNo.Server.Data.Processing;
using EvneNo.Services;
using Microsoft.Practices.EnterpriseLibrary.Data;
using Newtonsoft.Json.Linq;
using Xunit;

namespace EvneNo.Tests.Console
{
    [Collection("Console")]
    public class PoliciesTests
    {
        private readonly ConsoleSite site;
        /// <summary>
        /// A space and eight hex digits of a fresh Guid are appended to every name this instance
        /// creates. For example, "Servers" becomes "Servers " plus eight hex digits. This lets the
        /// Single lookups by name find only this instance's row in the site's shared database.
        /// </summary>
        private readonly string suffix = " " + Guid.NewGuid().ToString("N").Substring(0, 8);

        public PoliciesTests(ConsoleSite site)
        {
            this.site = site;
        }

        // The page's load after the sign-in reads the user's permissions, as the browser's reload does.
        private ConsoleClient Admin()
        {
            ConsoleClient client = site.NewClient().Login("admin", "admin");
            client.Get("Default.aspx");
            return client;
        }

        // The site's own database
        private static object SiteScalar(string sql)
        {
            // Takes the tests' connection string and appends "_site" to its Database entry, so the
            // query runs against the database the site uses rather than the tests' own.
            var connection = new DbConnectionStringBuilder { ConnectionString = ConfigurationManager.ConnectionStrings["EvneNo"].ConnectionString };
            connection["Database"] += "_site";
            var db = new Database(connection.ConnectionString);
            return db.ExecuteScalar(db.GetSqlStringCommand(sql));
        }

        // The site's management service, as an endpoint calls it
        internal static IManagementService Service()
        {
            // The port comes from CONSOLE_TEST_PORT when it is set, otherwise a fixed default is
            // used. Each call creates a new channel over a plain BasicHttpBinding.
            string address = "http://127.0.0.1:" + (Environment.GetEnvironmentVariable("CONSOLE_TEST_PORT") ?? "18080") + "/Services/ManagementService.svc";
            return new ChannelFactory<IManagementService>(new BasicHttpBinding(), address).CreateChannel();
        }

        private static JArray Tree(ConsoleClient client, string node = "root")
        {
            // The tree's NodeLoad for the given node id returns that node's children as the "data"
            // array. The default "root" returns the top-level policies in priority order.
            return (JArray)client.Ajax("Default.aspx", "policyManagementTreeControl$tree", "NodeLoad", null, "node", node)["data"];
        }

        // EditPolicyDialog's OK: a new policy at the bottom of the tree, or the policy renamed
        private static JObject EditPolicy(ConsoleClient client, string name, string policyId = null, ContainerType type = ContainerType.Local)
        {
            // policyRename is true only when an id is passed. The priority is the current root
            // count plus one, so with three policies in the tree a new one gets priority 4 and
            // lands last. Tree is therefore requested once before the click.
            return client.Ajax("Default.aspx", "editPolicy$okButton", "Click",
                new { policyRename = policyId != null, priority = Tree(client).Count + 1, containerType = (int)type, policyId },
                "editPolicy$nameTextField", name);
        }

        private string CreatePolicy(ConsoleClient client, string name, ContainerType type = ContainerType.Local)
        {
            // The save must report success. The new id is then read from the tree by the suffixed
            // name, and Single throws if that name appears zero times or more than once.
            Assert.True((bool)EditPolicy(client, name + suffix, null, type)["success"]);
            return (string)Tree(client).Single(n => (string)n["text"] == name + suffix)["id"];
        }

        // A setting's value as the settings grid saves it (null: the setting dialog's reset)
        private static JObject SaveSetting(ConsoleClient client, string policyId, string category, string name, SettingType type, string value, bool draft = false, string options = "")
        {
            // Multi is set for Path settings and for any setting given options. The record is sent
            // as the single "Updated" entry, serialized to a JSON string in the "data" field, and
            // pathIndex names the category being saved.
            var record = new { IsCategory = false, Category = category, Name = name, Value = value, Type = (int)type, Multi = type == SettingType.Path || options != "", Options = options };
            return client.Ajax("Default.aspx", "policyManagementControl$settingsStore", "save", new { policyId, pathIndex = category, draft },
                "data", new JObject { ["Updated"] = new JArray(JObject.FromObject(record)) }.ToString());
        }

        private static JArray Settings(ConsoleClient client, string policyId, string pathIndex = null)
        {
            // A null pathIndex lists the policy's top level, which is its categories. A category
            // path lists the settings under it.
            return (JArray)client.Ajax("Default.aspx", "policyManagementControl$settingsStore", "refresh", new { policyId, pathIndex })["data"];
        }

        private static object Method(ConsoleClient client, string method, params object[] args)
        {
            // Fails the test with the server's errorMessage when success is false. Otherwise it
            // unwraps the raw "data" value, so callers compare against a bool or a string. The
            // JValue cast throws if data is an object or an array.
            JObject answer = client.AjaxMethod("Default.aspx", method, args);
            Assert.True((bool)answer["success"], (string)answer["errorMessage"]);
            return ((JValue)answer["data"]).Value;
        }

        private static string Merged(IManagementService service, Guid id, string path)
        {
            // Expects exactly one policy XML for the endpoint and parses it. The result is null
            // when the merged policy has no setting at the path, and otherwise that setting's
            // single value.
            PolicySetting setting = Policy.FromXmlString(service.GetPolicies(id).Single()).FindPolicySettingByPath(path);
            return setting == null ? null : setting.Values.Single();
        }

        private Guid Register(IManagementService service, out int endpointId)
        {
            // Registers a new endpoint through the service with a suffixed host name and tag. It
            // then reads the site's numeric Endpoints.Id for the returned guid, which the
            // association ids "e<id>#0" are built from.
            Guid id = service.RequestGuid("host" + suffix, new[] { "10.9.8.7" }, null, "Windows", "tag" + suffix);
            endpointId = Convert.ToInt32(SiteScalar("SELECT Id FROM Endpoints WHERE RegisteredId = '" + id + "'"));
            return id;
        }

        [Fact]
        public void PoliciesAreListedCreatedRenamedReprioritizedAndRemoved()
        {
            ConsoleClient client = Admin();
            // The second policy is created in the User container, and its tooltip is checked
            // below.
            string first = CreatePolicy(client, "Servers"), second = CreatePolicy(client, "Laptops", ContainerType.User);
            // Asking for a new policy named as the first one but in lower case is refused with
            // alreadyExists "1", so the test expects the name check to ignore case.
            Assert.Equal("1", (string)EditPolicy(client, "servers" + suffix)["extraParamsResponse"]["alreadyExists"]);
            Assert.Equal("Applies to: User Default ", (string)Tree(client).Single(n => (string)n["id"] == second)["qtip"]);

            // Renaming the second policy to the first's name is refused the same way. A valid
            // rename answers with the new name under extraParamsResponse.
            Assert.Equal("1", (string)EditPolicy(client, "Servers" + suffix, second)["extraParamsResponse"]["alreadyExists"]);
            Assert.Equal("Notebooks" + suffix, (string)EditPolicy(client, "Notebooks" + suffix, second)["extraParamsResponse"]["Name"]);

            // Reads the first policy's priority before the move, so that the value can be compared
            // with the second policy's priority at the end.
            object firstPriority = SiteScalar("SELECT Priority FROM Policies WHERE Id = '" + first + "'");
            JArray tree = Tree(client);
            // The two policies were created back to back, so the second one sits directly after
            // the first in the tree.
            int firstIndex = tree.IndexOf(tree.Single(n => (string)n["id"] == first)), secondIndex = firstIndex + 1;
            // Passes the two ids followed by their indexes, the second policy's first. Afterwards
            // the renamed policy must come before "Servers" at the same two positions.
            Assert.Equal(true, Method(client, "Policies.RePrioritizePolicy", second, first, secondIndex, firstIndex));
            Assert.Equal(new[] { "Notebooks" + suffix, "Servers" + suffix }, Tree(client).Select(n => (string)n["text"]).Skip(firstIndex).Take(2));

            // After the first policy is removed, the second must hold the priority value that the
            // first had before the move.
            Assert.Equal(true, Method(client, "Policies.RemovePolicy", first));
            Assert.DoesNotContain(Tree(client), n => (string)n["id"] == first);
            Assert.Equal(firstPriority, SiteScalar("SELECT Priority FROM Policies WHERE Id = '" + second + "'"));
        }

        [Fact]
        public void SettingsAreListedFromTheDefinitionsSetAndReset()
        {
            ConsoleClient client = Admin();
            string policy = CreatePolicy(client, "Settings");
            // A new policy's top level lists the definition's categories, Agent and Search. Under
            // the policy's tree node, Search's first child carries the pathIndex
            // "Search/Locations".
            Assert.Equal(new[] { "Agent", "Search" }, Settings(client, policy).Select(s => (string)s["Name"]));
            Assert.Equal("Search/Locations", (string)Tree(client, policy).Single(n => (string)n["text"] == "Search")["children"][0]["pathIndex"]);

            // A Path value is saved as one comma-separated string and read back the same way. In
            // the stored Definition XML each path becomes its own Value element.
            Assert.True((bool)SaveSetting(client, policy, "Search/Locations", "Folders", SettingType.Path, "C:/Data,D:/Share")["success"]);
            Assert.Equal("C:/Data,D:/Share", (string)Settings(client, policy, "Search/Locations").Single(s => (string)s["Name"] == "Folders")["Value"]);
            Assert.Contains("<Value>D:/Share</Value>", (string)SiteScalar("SELECT Definition FROM Policies WHERE Id = '" + policy + "'"));
            // The StringList setting is saved with its options as a JSON array, and Multi is
            // therefore true.
            SaveSetting(client, policy, "Search/Locations", "FileTypes", SettingType.StringList, "doc,txt", options: "[\"doc\",\"txt\"]");
            Assert.Equal("doc,txt", (string)Settings(client, policy, "Search/Locations").Single(s => (string)s["Name"] == "FileTypes")["Value"]); // as it is saved

            // Saving null resets a setting, so after both resets every setting in the category has
            // a JSON null Value.
            SaveSetting(client, policy, "Search/Locations", "Folders", SettingType.Path, null);
            SaveSetting(client, policy, "Search/Locations", "FileTypes", SettingType.StringList, null, options: "[\"doc\",\"txt\"]");
            Assert.All(Settings(client, policy, "Search/Locations"), s => Assert.Equal(JTokenType.Null, s["Value"].Type));
        }

        [Fact]
        public void ClientTasksAreCreatedScheduledEditedAndRemoved()
        {
            ConsoleClient client = Admin();
            // The page must include the stop-task option's text as a table cell.
            Assert.Contains("<td>Only stop the same task of EvneNo</td>", client.Get("Default.aspx"));
            string policy = CreatePolicy(client, "Tasks");
            // BeforeShow in mode 0 with the policy id prepares a new task, and its answer must
            // preselect the once schedule.
            Assert.Contains("editTask_schedule_onceRadio.setValue(true);",
                client.Ajax("Default.aspx", "editTask$dialog", "BeforeShow", new { editId = policy }, "editTask$mode", "0")["scripts"].Values<string>());

            // Creates a weekly task with an interval of 2 and Monday and Friday checked. The
            // server builds the summary "Every 2 week(s) on Monday, Friday" from those fields and
            // returns the new task's id.
            JObject answer = client.Ajax("Default.aspx", "editTask$okButton", "Click", new { editId = policy, draft = false },
                "editTask$mode", "0", "editTask$nameTextField", "Weekly", "editTask$schedule$startDateField", "2026-09-01",
                "editTask$schedule$startTimeField", "22:30", "editTask$schedule$onceRadio", "false", "editTask$schedule$weeklyRadio", "true",
                "editTask$schedule$weekRecurNumberField", "2", "editTask$schedule$monCheckbox", "true", "editTask$schedule$friCheckbox", "true",
                "editTask$taskSettings$stopTaskComboBox", "1", "editTask$taskSettings$userContextCheckBox", "true");
            Assert.Equal("Every 2 week(s) on Monday, Friday", (string)answer["extraParamsResponse"]["Schedule"]);
            string task = (string)answer["extraParamsResponse"]["Id"];
            // The policy's task store must now list exactly that one task.
            JArray tasks = (JArray)client.Ajax("Default.aspx", "policyManagementControl$tasksStore", "refresh", new { policyId = policy })["data"];
            Assert.Equal(task, (string)tasks.Single()["Id"]);

            // BeforeShow in mode 1 with the task id loads the saved task, so the Friday checkbox
            // must come back checked.
            Assert.Contains("editTask_schedule_friCheckbox.setValue(true);",
                client.Ajax("Default.aspx", "editTask$dialog", "BeforeShow", new { editId = task }, "editTask$mode", "1")["scripts"].Values<string>());
            // Edits the task to a daily schedule every 3 days, with stop option "2".
            answer = client.Ajax("Default.aspx", "editTask$okButton", "Click", new { editId = task, draft = false },
                "editTask$mode", "1", "editTask$nameTextField", "Daily", "editTask$schedule$onceRadio", "false",
                "editTask$schedule$dailyRadio", "true", "editTask$schedule$dayRecurNumberField", "3", "editTask$taskSettings$stopTaskComboBox", "2");
            Assert.True((bool)answer["success"], (string)answer["errorMessage"]);
            // In the site's SQL, || joins Name and Definition into one string. The result
            // therefore starts with the new name followed by the task XML, which must record the
            // 3-day interval and stop option "2" as StopTask="AllTasks".
            string definition = (string)SiteScalar("SELECT Name || Definition FROM ClientTasks WHERE Id = '" + task + "'");
            Assert.StartsWith("Daily<Task", definition);
            Assert.Contains("<DaysInterval>3</DaysInterval>", definition);
            Assert.Contains("StopTask=\"AllTasks\"", definition);

            // COUNT comes back as a long. Assert.Equal compares as object here, so a boxed int 0
            // would not equal it and the expected value must be 0L.
            Assert.Equal(true, Method(client, "PolicyManagement.RemoveTask", task, false));
            Assert.Equal(0L, SiteScalar("SELECT COUNT(*) FROM ClientTasks WHERE Id = '" + task + "'"));
        }

        [Fact]
        public void AnAssociatedEndpointGetsTheMergedPolicyWithItsTasksFromTheManagementService()
        {
            ConsoleClient client = Admin();
            IManagementService service = Service();
            int endpointId;
            Guid id = Register(service, out endpointId);
            // The association tree's id for a tag is "t" plus TagId. The id is read from the link
            // between the tag and the endpoint that registration made.
            string tag = "t" + SiteScalar("SELECT TagId FROM TagsEndpoints WHERE EndpointId = " + endpointId);
            string policy = CreatePolicy(client, "Associated");
            SaveSetting(client, policy, "Agent", "PollInterval", SettingType.Integer, "15");
            // Adds a mode 0 task named "Search" to the policy, so that the merged policy carries a
            // task.
            client.Ajax("Default.aspx", "editTask$okButton", "Click", new { editId = policy, draft = false },
                "editTask$mode", "0", "editTask$nameTextField", "Search", "editTask$taskSettings$stopTaskComboBox", "0");

            // The policy is associated with the tag. The loader's root must list that tag, and the
            // tag's node must list the endpoint as "Never Applied" until the endpoint confirms.
            Assert.Equal(true, Method(client, "PolicyManagement.AddAssociation", policy, new[] { tag }));
            Assert.Equal(tag, (string)JArray.Parse(client.Get("Controls/PolicyAssocLoader.ashx?node=root&policyId=" + policy)).Single()["id"]);
            JToken endpoint = JArray.Parse(client.Get("Controls/PolicyAssocLoader.ashx?node=" + tag + "&policyId=" + policy)).Single();
            Assert.Equal("Never Applied", (string)endpoint["state"]);

            // The endpoint asks for its state with a client version string. It must get
            // HasPolicies, and then the merged policy with the saved PollInterval and the one
            // task.
            Assert.Equal(EndpointState.HasPolicies, service.GetClientState(id, "1.0"));
            Policy merged = Policy.FromXmlString(service.GetPolicies(id).Single());
            Assert.Equal("15", merged.FindPolicySettingByPath("Agent/PollInterval").Values.Single());
            Assert.Equal("Search", merged.Tasks.Single().Name);
            // Confirming through the service must turn the endpoint's state in the console to
            // "Applied".
            service.ConfirmPolicies(id);
            Assert.Equal("Applied", (string)JArray.Parse(client.Get("Controls/PolicyAssocLoader.ashx?node=" + tag + "&policyId=" + policy)).Single()["state"]);

            // The tag association is replaced by one on the endpoint itself, using the node id
            // "e<id>#0". Once that is removed too, the service returns no policies for the
            // endpoint.
            Assert.Equal(true, Method(client, "PolicyManagement.RemoveAssociation", policy, tag));
            Assert.Equal(true, Method(client, "PolicyManagement.AddAssociation", policy, new[] { "e" + endpointId + "#0" }));
            Assert.Equal("e" + endpointId + "#0", (string)JArray.Parse(client.Get("Controls/PolicyAssocLoader.ashx?node=root&policyId=" + policy)).Single()["id"]);
            Assert.Equal(true, Method(client, "PolicyManagement.RemoveAssociation", policy, "e" + endpointId + "#0"));
            Assert.Empty(service.GetPolicies(id));
        }

        [Fact]
        public void TheHigherPriorityPolicyWinsAndReprioritizingTurnsItOver()
        {
            ConsoleClient client = Admin();
            IManagementService service = Service();
            int endpointId;
            Guid id = Register(service, out endpointId);
            // "High" is created first, so it gets the smaller priority number. Both policies set
            // PollInterval, and both are associated with the same endpoint.
            string high = CreatePolicy(client, "High"), low = CreatePolicy(client, "Low");
            SaveSetting(client, high, "Agent", "PollInterval", SettingType.Integer, "10");
            SaveSetting(client, low, "Agent", "PollInterval", SettingType.Integer, "20");
            Method(client, "PolicyManagement.AddAssociation", high, new[] { "e" + endpointId + "#0" });
            Method(client, "PolicyManagement.AddAssociation", low, new[] { "e" + endpointId + "#0" });
            // With both policies applying, the merged value is High's 10.
            Assert.Equal("10", Merged(service, id, "Agent/PollInterval"));

            // Moves Low ahead of High, after which the merged value becomes Low's 20.
            Method(client, "Policies.RePrioritizePolicy", low, high, 1, 0);
            Assert.Equal("20", Merged(service, id, "Agent/PollInterval"));
        }

        [Fact]
        public void ADraftStaysFromTheEndpointsUntilItIsPublishedOrIsCancelled()
        {
            ConsoleClient client = Admin();
            IManagementService service = Service();
            int endpointId;
            Guid id = Register(service, out endpointId);
            string policy = CreatePolicy(client, "Drafted");
            SaveSetting(client, policy, "Search", "Enabled", SettingType.Bit, "0");
            Method(client, "PolicyManagement.AddAssociation", policy, new[] { "e" + endpointId + "#0" });

            // Publication with an empty target and false creates a draft of the policy and returns
            // the draft's id. A second request for a draft is refused, and the draft shows in the
            // tree as the policy's child.
            string draft = (string)Method(client, "Policies.Publication", policy, "", false);
            Assert.Equal("The policy is already in the draft mode.", (string)client.AjaxMethod("Default.aspx", "Policies.Publication", new object[] { policy, "", false })["errorMessage"]);
            Assert.Equal(policy, (string)Tree(client).Single(n => (string)n["id"] == draft)["parentId"]);
            // The draft's change is saved with draft set to true, and the endpoint still gets the
            // published "0".
            SaveSetting(client, draft, "Search", "Enabled", SettingType.Bit, "1", true);
            Assert.Equal("0", Merged(service, id, "Search/Enabled"));

            // Publishing the draft into the policy returns the policy's id, and the endpoint now
            // gets "1". Exactly one row with the policy's name has no DraftId.
            Assert.Equal(policy, Method(client, "Policies.Publication", draft, policy, false));
            Assert.Equal("1", Merged(service, id, "Search/Enabled"));
            Assert.Equal(1L, SiteScalar("SELECT COUNT(*) FROM Policies WHERE Name = 'Drafted" + suffix + "' AND DraftId IS NULL"));

            // A new draft is changed and then passed with true as the last argument. Its value
            // must not reach the endpoint, and the draft must leave the tree.
            draft = (string)Method(client, "Policies.Publication", policy, "", false);
            SaveSetting(client, draft, "Search", "Enabled", SettingType.Bit, "0", true);
            Assert.Equal(policy, Method(client, "Policies.Publication", draft, policy, true));
            Assert.Equal("1", Merged(service, id, "Search/Enabled"));
            Assert.DoesNotContain(Tree(client), n => (string)n["id"] == draft);
        }
    }
}
