/*
 * Integration tests of the console's data tabs, run against the site's shared database.
 * UploadedData builds an encrypted SQLite match file and a UTF-32 comma-separated log file,
 * uploads both through UploadProcessor, and runs the import jobs. It then answers tree node ids of
 * the form "e<id>#0". DataTabsTests drives the site's Ajax stores and page methods through a
 * logged-in ConsoleClient and checks the JSON answers. MatchesGridStateTests calls GridDataHandler
 * directly inside the site's domain through Run. Every row a test creates carries a random
 * eight-character tag, so Remove can delete exactly that test's data.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Web;
using EvneNo.Console.Processing;
using EvneNo.Console.Processing.EndpointsData;
using EvneNo.Console.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Services;
using EvneNo.Services.Processing;
using EvneNo.Services.Processing.LogDataImport;
using Newtonsoft.Json.Linq;
using Xunit;

namespace EvneNo.Tests.Console
{
    /// <summary>
    /// Uploads and imports data as the services and the server service do, on the database of its domain's configuration
    /// (ConsoleSite.Data: the site's).
    /// </summary>
    public class UploadedData : MarshalByRefObject
    {
        /// <summary>
        /// The upload target is derived from Id alone, so reassigning Id between the match and log
        /// uploads points UploadFile at a different temp file.
        /// </summary>
        private class UploadConfig : IUploadConfig
        {
            public Guid Id { get; set; }

            public string FilePath
            {
                get { return Path.Combine(Path.GetTempPath(), "evneno-upload-" + Id); }
            }
        }

        /// <summary>
        /// Import jobs are processed with this stub; IsStop is always false, so jobs run to the
        /// end.
        /// </summary>
        private class Running : IServiceProcessor
        {
            public bool IsStop
            {
                get { return false; }
            }
        }

        // lives as long as the tests
        public override object InitializeLifetimeService()
        {
            // A null lease means the remoting proxy that the test domain holds is never expired by
            // the default lease timeout.
            return null;
        }

        // the same agent at each import of the tag
        public static Guid AgentGuid(string tag)
        {
            // MD5 gives exactly the 16 bytes the Guid constructor needs, so re-importing the same
            // tag, or polling with it, reaches the same agent.
            return new Guid(MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(tag)));
        }

        /// <summary>
        /// Imports a match file of two endpoints (three locations, four matches of three types, the first location's
        /// quarantined) and a log file of three lines; returns the two endpoints' tree node ids.
        /// </summary>
        public string[] Import(string tag)
        {
            // {0} is the tag, so endpoint names end in "-tag" for Remove, and {1} is the first
            // location's creation time as a file time. Per-location instances are 2+1, 1 and 3,
            // giving 7 in total. The single actions row ties location L1 and match M1 to action
            // type 2.
            Import(string.Format(@"
CREATE TABLE dataver (Version integer); INSERT INTO dataver VALUES (5);
CREATE TABLE searchdetails (name text, value text);
INSERT INTO searchdetails VALUES ('searchusername', 'alice'), ('searchstart', '2024-03-01 09:00:00'), ('searchcompleted', '2024-03-01 09:30:00');
CREATE TABLE endpoints (endpointid integer, endpointname text, ipaddress text, macaddress text, version text, platform text);
INSERT INTO endpoints VALUES (1, 'AGENT-{0}', '192.168.7.10', NULL, '5.0', 'Windows'), (2, 'HOST-{0}', NULL, NULL, NULL, NULL);
CREATE TABLE locations (locationid integer, endpointid integer, location text, createdate integer, modifydate integer, accessdate integer,
  filesize integer, fileowner text, fileattributes integer, internaltype integer, filetype text, locationdistinctid text);
INSERT INTO locations VALUES (1, 1, 'C:\docs\a.txt', {1}, NULL, NULL, 120, 'alice', 32, 9, 'Text', 'L1-{0}'),
  (2, 1, 'C:\docs\b.txt', NULL, NULL, NULL, 5, NULL, NULL, 9, 'Text', 'L2-{0}'),
  (3, 2, 'D:\x.doc', NULL, NULL, NULL, 7, NULL, NULL, 9, 'Word', 'L3-{0}');
CREATE TABLE matches (matchid integer, locationid integer, match text, identitytype integer, instances integer, matchdistinctid text);
INSERT INTO matches VALUES (1, 1, '123-45-6789', 1, 2, 'M1'), (2, 1, '4111111111111111', 2, 1, 'M2'), (3, 2, 'hunter-{0}', 3, 1, 'M3'),
  (4, 3, '987-65-4321', 1, 3, 'M4');
CREATE TABLE actions (locationdistinctid text, matchdistinctid text, actiontime text, actiontype integer);
INSERT INTO actions VALUES ('L1-{0}', 'M1', '2024-03-01 10:00:00', 2);", tag, new DateTime(2024, 2, 1).ToFileTimeUtc()), AgentGuid(tag),
                "bob", "AGENT-" + tag, 7, "2024-01-02 10:00:00,Error,disk full\r\n2024-01-02 10:01:00,Info,started " + tag + "\r\n2024-01-02 10:02:00,Debug,step 1\r\n");
            // The agent comes first, so tests use index 0 for the agent and index 1 for the host.
            return Nodes("AGENT-" + tag, "HOST-" + tag);
        }

        /// <summary>
        /// Uploads a match file of the tables that the SQL makes, of the agent, and a log file of the lines (comma separated,
        /// in UTF-32) of the endpoint, as the endpoints send them; imports the uploads.
        /// </summary>
        public void Import(string tables, Guid? agent, string logUser, string logEndpoint, uint logFlags, string logLines)
        {
            // The same phrase is the SQLite password and, once encrypted below, the key the server
            // needs to open the uploaded file.
            const string passPhrase = "pass phrase";
            // A fresh Guid per call keeps repeated imports of one tag from reusing a file.
            string file = Path.Combine(Path.GetTempPath(), "evneno-" + Guid.NewGuid() + ".sqlite");
            using (var connection = new SQLiteConnection("Data Source=" + file + ";Password=" + passPhrase))
            {
                connection.Open();
                var command = connection.CreateCommand();
                command.CommandText = tables;
                // The whole script, with all its CREATE and INSERT statements, runs as one batch.
                command.ExecuteNonQuery();
            }

            // the key as the endpoint sends it: encrypted with the server's public key, in CryptoAPI byte order
            var rsa = new RSACryptoServiceProvider();
            // The stored key is Base64 of an XML RSA key; loading the private key also gives the
            // public part that Encrypt uses.
            rsa.FromXmlString(Encoding.UTF8.GetString(Convert.FromBase64String(DataHelper.RSAPrivateKey)));
            // The phrase is encrypted as UTF-16LE bytes, and false selects PKCS#1 v1.5 padding.
            var key = rsa.Encrypt(Encoding.Unicode.GetBytes(passPhrase), false);
            // RSACryptoServiceProvider returns big-endian ciphertext, and reversing it yields the
            // little-endian layout.
            Array.Reverse(key);
            // The file is read only after the using block has closed the connection, so SQLite no
            // longer holds it when it is deleted next.
            var data = File.ReadAllBytes(file);
            File.Delete(file);
            var config = new UploadConfig();
            config.Id = UploadProcessor.RegisterMatchDataFile(false, key, agent);
            UploadProcessor.UploadFile(config, data, 0, null, true);

            var info = new LogDataInfo { User = logUser, Endpoint = logEndpoint, Flags = logFlags, Format = LogDataFileFormat.Comma };
            // Both uploads are registered before any job is generated; the tests read back both
            // the matches and the log lines after this single pass.
            config.Id = UploadProcessor.RegisterLogDataFile(false, info, null);
            // GetBytes emits no byte order mark, so the UTF-32 preamble is prepended to let the
            // reader detect the encoding.
            UploadProcessor.UploadFile(config, Encoding.UTF32.GetPreamble().Concat(Encoding.UTF32.GetBytes(logLines)).ToArray(), 0, null, true);

            // Jobs run synchronously here, so the imported rows exist by the time Import returns.
            foreach (var job in new ImportJobItem(config).GenerateJobs())
                job.Process(new Running());
        }

        /// <summary>
        /// The endpoints' tree node ids.
        /// </summary>
        public string[] Nodes(params string[] endpoints)
        {
            // Each name maps to "e" + Endpoints.Id + "#0"; for example, id 42 gives "e42#0".
            using (var db = new DataHelper())
                return endpoints.Select(name => "e" + db.ExecuteIntScalar(new SqlSimpleClause(
                    string.Format("SELECT Id FROM Endpoints WHERE Name = '{0}'", name))) + "#0").ToArray();
        }

        /// <summary>
        /// Arguments are formatted into the SQL with string.Format, so any literal brace in sql
        /// must be doubled; the affected row count is returned.
        /// </summary>
        public int Execute(string sql, params object[] args)
        {
            using (var db = new DataHelper())
                return db.ExecuteNonQuery(new SqlSimpleClause(string.Format(sql, args)));
        }

        /// <summary>
        /// Removes the data, policies, tasks, tags and reports of the tag: the console's tests share the site's database.
        /// </summary>
        public int Remove(string tag)
        {
            // Rows linked by endpoint are deleted before Endpoints, since the subqueries find
            // nothing once the endpoints are gone. Endpoints match "-tag" while policies, tasks,
            // tags and reports match " tag", which is how the tests name them.
            return Execute(@"DELETE FROM MatchLocations WHERE EndpointId IN (SELECT Id FROM Endpoints WHERE Name LIKE '%-{0}');
DELETE FROM LogData WHERE EndpointId IN (SELECT Id FROM Endpoints WHERE Name LIKE '%-{0}'); DELETE FROM Endpoints WHERE Name LIKE '%-{0}';
DELETE FROM Policies WHERE Name LIKE '% {0}'; DELETE FROM ClientTasks WHERE Name LIKE '% {0}'; DELETE FROM Tags WHERE Name LIKE '% {0}';
DELETE FROM Reports WHERE Title LIKE '% {0}';", tag);
        }

        /// <summary>
        /// Runs the action in this domain; answers the "result" that it sets in the domain's data.
        /// </summary>
        public object Run(CrossAppDomainDelegate action)
        {
            // The delegate runs in the domain this object lives in; Rules is static, so the
            // delegate carries no instance across. GetData answers null when the action set no
            // "result".
            action();
            return AppDomain.CurrentDomain.GetData("result");
        }

        /// <summary>
        /// The agent polls, applies its policies and reports that it ran the task, through the management service.
        /// </summary>
        public int Poll(string tag, Guid taskId)
        {
            var service = new ManagementService();
            // The version sent here is the "Client Version" that the status details later show.
            service.GetClientState(AgentGuid(tag), "5.1");
            service.ConfirmPolicies(AgentGuid(tag));
            // The order is poll, then confirm the current policy versions, then report the task;
            // the status test depends on versions changing only after this call.
            service.ReportTaskState(AgentGuid(tag), taskId, TaskHistoryState.Executed);
            return 0;
        }
    }

    /// <summary>
    /// Classes in the "Console" collection share the ConsoleSite fixture and never run in parallel
    /// with each other, which matters on a shared database.
    /// </summary>
    [Collection("Console")]
    public class DataTabsTests : IDisposable
    {
        private readonly ConsoleSite site;
        /// <summary>
        /// xUnit creates a new instance per test, so each test gets its own tag.
        /// </summary>
        private readonly string tag = Guid.NewGuid().ToString("N").Substring(0, 8);

        public DataTabsTests(ConsoleSite site)
        {
            this.site = site;
        }

        /// <summary>
        /// Runs after each test and deletes everything named with that test's tag.
        /// </summary>
        public void Dispose()
        {
            site.Data.Remove(tag);
        }

        /// <summary>
        /// Posts a store "refresh" with paging and sort values. A failed answer fails the test with
        /// the server's errorMessage. sort may be null for stores that take no order.
        /// </summary>
        private static JObject Refresh(ConsoleClient client, string store, object extraParams, int start, int limit, string sort, string dir = "ASC")
        {
            JObject answer = client.Ajax("Default.aspx", store, "refresh", extraParams,
                "start", start.ToString(), "limit", limit.ToString(), "sort", sort, "dir", dir);
            Assert.True((bool)answer["success"], (string)answer["errorMessage"]);
            return answer;
        }

        /// <summary>
        /// Fields are read as strings, so a Count of 3 comes back as "3".
        /// </summary>
        private static string[] Column(JObject answer, string field)
        {
            return answer["data"].Select(row => (string)row[field]).ToArray();
        }

        [Fact]
        public void SummaryCountsLastSearchesAndChartOfTheSelectedEndpoints()
        {
            string[] nodes = site.Data.Import(tag);
            Guid report = Guid.NewGuid();
            // The report's title ends in " tag" so Remove deletes it. Its SQL sums match counts
            // per match type for the chart below.
            site.Data.Execute("INSERT INTO Reports (Id, Title, Style, Sql) VALUES ('{0}', 'Matches by type {1}', 2, "
                + "'SELECT MatchTypes.Name, SUM(MatchData.Count) FROM MatchData JOIN MatchTypes ON MatchTypes.Id = MatchData.MatchTypeId GROUP BY MatchTypes.Name')", report, tag);
            ConsoleClient client = site.NewClient().Login("admin", "admin");

            // Both endpoint nodes are joined with commas to select them together.
            JToken counts = client.AjaxMethod("Default.aspx", "EndpointsSummary.GetData", new[] { string.Join(",", nodes) })["data"];
            // searched, with matches, searches, matches (2 + 1 + 1 + 3), protected (the quarantined location's), unprotected
            Assert.Equal(new[] { "2", "2", "1", "7", "3", "4" }, counts.Select(c => (string)c["value"]));
            JToken last = client.AjaxMethod("Default.aspx", "EndpointsSummary.GetEndpointData", new[] { nodes[1] })["data"];
            Assert.Equal("HOST-" + tag, (string)last.Single()["endpoint"]);
            // ToUniversalTime keeps the check independent of the machine's time zone.
            Assert.Equal(new DateTime(2024, 3, 1, 9, 30, 0), ((DateTime)last.Single()["lastsearch"]).ToUniversalTime());

            // Only the host is selected, and its only match (M4) has identity type 1.
            JToken chart = client.AjaxMethod("Default.aspx", "EndpointsSummary.GetChartData", new object[] { report.ToString(), nodes[1], 300 })["data"];
            Assert.Equal("ampie.swf", (string)chart["Swf"]);
            Assert.Contains("<slice title=\"Social Security Number\"", HttpUtility.UrlDecode((string)chart["FlashVars"]["chart_data"]));
            // Splitting on "<slice" and skipping the text before the first piece counts slices,
            // which must be exactly one.
            Assert.Single(HttpUtility.UrlDecode((string)chart["FlashVars"]["chart_data"]).Split(new[] { "<slice" }, StringSplitOptions.None).Skip(1));
        }

        [Fact]
        public void MatchGridPagesSortsGroupsColoursAndDeletesRows()
        {
            var nodes = new { data = string.Join(",", site.Data.Import(tag)) };
            ConsoleClient client = site.NewClient().Login("admin", "admin");

            // Counts are 3 (M4), 2 (M1), 1 and 1, so a three-row page sorted descending shows 3,
            // 2, 1 out of a total of 4.
            JObject page = Refresh(client, "matchDataControl$store", nodes, 0, 3, "Count", "DESC");
            Assert.Equal(4, (int)page["total"]);
            Assert.Equal(new[] { "3", "2", "1" }, Column(page, "Count"));
            Assert.Equal(new[] { "987-65-4321", "123-45-6789" }, Column(page, "Match").Take(2));
            // M4's location has no action, while M1 has the quarantine action from the imported
            // actions table.
            Assert.Equal(new[] { "None", "Quarantine" }, Column(page, "ActionName").Take(2));
            Assert.NotEqual((int)page["data"][0]["ActionColor"], (int)page["data"][1]["ActionColor"]);
            // sorted by the decrypted text
            Assert.Equal(new[] { "hunter-" + tag }, Column(Refresh(client, "matchDataControl$store", nodes, 3, 3, "Match"), "Match"));

            // the group of the page's last row (no action), summed over all pages
            page = Refresh(client, "matchDataControl$store", new { nodes.data, groupBy = "ActionName" }, 0, 2, "Count", "DESC");
            Assert.Equal(new[] { "None", "None" }, Column(page, "ActionName"));
            Assert.Contains("setSummary('[{\"Value\":0,\"Summaries\":{\"Count\":2}}]')", (string)page["scripts"][0]);

            // The store's save takes a JSON change set; deleting one row id drops the total from 4
            // to 3.
            Assert.True((bool)client.Ajax("Default.aspx", "matchDataControl$store", "save", null,
                "data", "{\"Deleted\":[{\"Id\":" + page["data"][0]["Id"] + "}]}")["success"]);
            Assert.Equal(3, (int)Refresh(client, "matchDataControl$store", nodes, 0, 3, "Count")["total"]);
        }

        [Fact]
        public void MatchTextIsMaskedWithoutTheUnmaskPermission()
        {
            // Only the host node is selected, so only M4 is listed.
            var nodes = new { data = site.Data.Import(tag)[1] };
            // a user with the admin's password whose role may view the data of all endpoints (0), no more
            site.Data.Execute(@"INSERT INTO Memberships (ApplicationName, UserName, PasswordHash, PasswordSalt)
SELECT ApplicationName, 'viewer-{0}', PasswordHash, PasswordSalt FROM Memberships WHERE UserName = 'admin';
INSERT INTO Roles (ApplicationName, RoleName) VALUES ('/', 'Viewers-{0}');
INSERT INTO UsersInRoles (UserId, RoleId) SELECT CAST(Memberships.Id AS text), RoleId FROM Memberships, Roles WHERE UserName = 'viewer-{0}' AND RoleName = 'Viewers-{0}';
INSERT INTO Permissions (RoleId, PermissionId, Type, Value) SELECT RoleId, 0, 1, 1 FROM Roles WHERE RoleName = 'Viewers-{0}';", tag);

            JObject page = Refresh(site.NewClient().Login("viewer-" + tag, "admin"), "matchDataControl$store", nodes, 0, 10, "Count");
            // Masking keeps only the last four characters.
            Assert.Equal(new[] { "****4321" }, Column(page, "Match"));
            Assert.Empty(page["scripts"]);
            // The admin sees the same row unmasked.
            Assert.Equal(new[] { "987-65-4321" }, Column(Refresh(site.NewClient().Login("admin", "admin"), "matchDataControl$store", nodes, 0, 10, "Count"), "Match"));
        }

        [Fact]
        public void MatchHistoryAndLocationPropertiesOfAMatch()
        {
            var nodes = new { data = site.Data.Import(tag)[0] };
            ConsoleClient client = site.NewClient().Login("admin", "admin");
            // Sorted by text, rows[0] is M1 (location 1, the one with size, owner and creation
            // date) and rows[1] is M2.
            JArray rows = (JArray)Refresh(client, "matchDataControl$store", nodes, 0, 10, "Match")["data"];

            // the card's match: found, then quarantined with its location
            JObject history = Refresh(client, "matchDataHistoryControl$store", new { data = (string)rows[1]["Id"] }, 0, 1, "ActionName", "DESC");
            // The first page (one row, ActionName descending) shows Quarantine; offset 1 then
            // shows None.
            Assert.Equal(2, (int)history["total"]);
            Assert.Equal(new[] { "Quarantine" }, Column(history, "ActionName"));
            Assert.Equal(new[] { "None" }, Column(Refresh(client, "matchDataHistoryControl$store", new { data = (string)rows[1]["Id"] }, 1, 1, "ActionName", "DESC"), "ActionName"));

            JObject properties = client.Ajax("Default.aspx", "locationProperties$dialog", "BeforeShow", new { matchId = (string)rows[0]["Id"] });
            Assert.Contains("locationProperties_fileSizeTextBox.setValue(\"120\");", properties["scripts"].Values<string>());
            Assert.Contains("locationProperties_fileOwnerTextBox.setValue(\"alice\");", properties["scripts"].Values<string>());
            // Only the year is checked, so the date format and time zone do not matter.
            Assert.Contains("2024", properties["scripts"].Values<string>().Single(script => script.StartsWith("locationProperties_createDateTextBox")));
        }

        [Fact]
        public void ExcludedMatchAndLogMessageAreDeletedAndLaterImportsSkipThem()
        {
            var nodes = new { data = site.Data.Import(tag)[0] };
            ConsoleClient client = site.NewClient().Login("admin", "admin");
            // Row ids are looked up by text, since the rows' order and ids vary between runs.
            string match = (string)Refresh(client, "matchDataControl$store", nodes, 0, 10, "Match")["data"].Single(row => (string)row["Match"] == "hunter-" + tag)["Id"];
            string log = (string)Refresh(client, "logDataControl$store", nodes, 0, 10, "Message")["data"].Single(row => (string)row["Message"] == "started " + tag)["Id"];

            // BeforeShow prefills the dialog with the selected row's text.
            Assert.Contains("matchDataExclude_matchTextField.setValue(\"hunter-" + tag + "\");", client.Ajax("Default.aspx", "matchDataExclude$dialog", "BeforeShow",
                new { data = match, isNew = "1" })["scripts"].Values<string>());
            // With the remove box ticked, the answer asks the client to delete the row ("1").
            Assert.Equal("1", (string)client.Ajax("Default.aspx", "matchDataExclude$okButton", "Click", new { data = match, isNew = "1" },
                "matchDataExclude$matchRadio", "true", "matchDataExclude$matchTextField", "hunter-" + tag, "matchDataExclude$removeCheckbox", "true")["extraParamsResponse"]["delete"]);
            Assert.Contains("logDataExclude_messageTextField.setValue(\"started " + tag + "\");", client.Ajax("Default.aspx", "logDataExclude$dialog", "BeforeShow",
                new { data = log, isNew = "1" })["scripts"].Values<string>());
            Assert.Equal("1", (string)client.Ajax("Default.aspx", "logDataExclude$okButton", "Click", new { data = log, isNew = "1" },
                "logDataExclude$messageTextField", "started " + tag, "logDataExclude$removeCheckbox", "true")["extraParamsResponse"]["delete"]);

            // A second import of the same tag reaches the same agent through AgentGuid. The
            // excluded match and log line are not imported again, while the other log lines are
            // added a second time.
            site.Data.Import(tag);
            Assert.Equal(new[] { "123-45-6789", "4111111111111111" }, Column(Refresh(client, "matchDataControl$store", nodes, 0, 10, "Match"), "Match"));
            Assert.Equal(new[] { "disk full", "disk full", "step 1", "step 1" }, Column(Refresh(client, "logDataControl$store", nodes, 0, 10, "Message"), "Message"));
        }

        [Fact]
        public void LogGridPagesSortsAndDeletesRows()
        {
            var nodes = new { data = string.Join(",", site.Data.Import(tag)) };
            ConsoleClient client = site.NewClient().Login("admin", "admin");

            // By message, "started …" sorts before "step 1" ("sta" < "ste"), so offset 2 holds
            // "step 1".
            JObject page = Refresh(client, "logDataControl$store", nodes, 0, 2, "Message");
            Assert.Equal(3, (int)page["total"]);
            Assert.Equal(new[] { "disk full", "started " + tag }, Column(page, "Message"));
            Assert.Equal(new[] { "step 1" }, Column(Refresh(client, "logDataControl$store", nodes, 2, 2, "Message"), "Message"));
            Assert.Equal(new[] { "Debug", "Error", "Info" }, Column(Refresh(client, "logDataControl$store", nodes, 0, 3, "LogType"), "LogType"));
            // The newest timestamp is the third log line.
            page = Refresh(client, "logDataControl$store", nodes, 0, 1, "Timestamp", "DESC");
            Assert.Equal(new[] { "step 1" }, Column(page, "Message"));

            Assert.True((bool)client.Ajax("Default.aspx", "logDataControl$store", "save", null,
                "data", "{\"Deleted\":[{\"Id\":" + page["data"][0]["Id"] + "}]}")["success"]);
            // After the deletion only the other two lines remain.
            Assert.Equal(new[] { "disk full", "started " + tag }, Column(Refresh(client, "logDataControl$store", nodes, 0, 3, "Message"), "Message"));
        }

        [Fact]
        public void EndpointStatusShowsDetailsTasksPoliciesAndLastPoll()
        {
            string[] nodes = site.Data.Import(tag);
            Guid applied = Guid.NewGuid(), outdated = Guid.NewGuid(), added = Guid.NewGuid(), task = Guid.NewGuid();
            // The placeholders are {0} policy id, {1} name prefix, {2} tag and {3} the endpoint id
            // as ElementId.
            string policies = @"INSERT INTO Policies (Id, Name, Version) VALUES ('{0}', '{1} {2}', 1);
INSERT INTO PolicyAssociations (PolicyId, ElementId, Type) VALUES ('{0}', {3}, 0);";
            // The endpoint id is the text between "e" and "#"; for example, "e42#0" gives
            // IndexOf('#') = 3 and Substring(1, 2) = "42".
            string agent = nodes[0].Substring(1, nodes[0].IndexOf('#') - 1);
            // The template is repeated with {0}→{4} and {1}→{5} for a second, "Outdated" policy;
            // the task is tied to the Applied policy.
            site.Data.Execute(policies + policies.Replace("{0}", "{4}").Replace("{1}", "{5}") + @"
INSERT INTO ClientTasks (Id, Name, Type) VALUES ('{6}', 'Search {2}', 1);
INSERT INTO ClientTasksAssociations (ClientTaskId, PolicyId) VALUES ('{6}', '{0}');", applied, "Applied", tag, agent, outdated, "Outdated", task);
            site.Data.Poll(tag, task);
            // After the poll, the Outdated policy's version is raised and a "New" policy is added,
            // so the agent has confirmed neither. The trailing {4} argument fills the UPDATE.
            site.Data.Execute("UPDATE Policies SET Version = 2 WHERE Id = '{4}';" + policies, added, "New", tag, agent, outdated);
            ConsoleClient client = site.NewClient().Login("admin", "admin");

            // The details store takes the node as "id" and needs no sort.
            JObject details = Refresh(client, "endpointsStatusControl$detailsStore", new { id = nodes[0] }, 0, 10, null);
            Assert.Equal(new[] { "AGENT-" + tag, "5.1", "192.168.7.10" }, details["data"]
                .Where(row => new[] { "Host Name", "Client Version", "Address 1" }.Contains((string)row["Name"])).Select(row => (string)row["Value"]));
            JToken run = Refresh(client, "endpointsStatusControl$tasksStore", new { data = nodes[0] }, 0, 10, null)["data"].Single();
            Assert.Equal(new[] { "AGENT-" + tag, "Search " + tag, "Search", "Executed" }, new[] { "Name", "TaskName", "TaskType", "LastRunState" }.Select(field => (string)run[field]));
            Assert.NotNull((DateTime?)run["LastRunTime"]);
            JObject states = Refresh(client, "endpointsStatusControl$policiesStore", new { data = string.Join(",", nodes) }, 0, 10, "PolicyName");
            Assert.Equal(new[] { "Applied " + tag, "New " + tag, "Outdated " + tag, null }, Column(states, "PolicyName"));
            Assert.Equal(new[] { "Applied", "Never Applied", "Outdated", null }, Column(states, "State"));
            // the endpoints that registered, with their last poll
            JToken polled = Refresh(client, "endpointsStatusControl$endpointsStore", new { data = string.Join(",", nodes) }, 0, 10, "Name")["data"].Single();
            Assert.Equal(nodes[0], (string)polled["EndpointId"]);
            Assert.NotNull((DateTime?)polled["LastPoll"]);
        }
    }
    /// <summary>
    /// The SQL rules of the match grid's state, through GridDataHandler. They run in the site's domain, on its database:
    /// an import into the tests' database would race ImportTests' own, which takes every pending upload.
    /// </summary>
    [Collection("Console")]
    public class MatchesGridStateTests
    {
        private readonly ConsoleSite site;

        public MatchesGridStateTests(ConsoleSite site)
        {
            this.site = site;
        }

        private static List<string> Matches(DataTable rows)
        {
            return rows.Rows.Cast<DataRow>().Select(row => (string)row["Match"]).ToList();
        }

        [Fact]
        public void PagesSortByMappedFieldsSumTheGroupsAroundThePageAndKeepToTheTagsAllowed()
        {
            // The checks run in the site's domain, where GridDataHandler reads the site's
            // database.
            site.Data.Run(Rules);
        }

        private static void Rules()
        {
            // This class has no Dispose, so the tag is made here and removed in the finally block
            // even when an assertion fails.
            string tag = Guid.NewGuid().ToString("N").Substring(0, 8);
            var data = new UploadedData();
            try
            {
                Rules(tag, data.Import(tag));
            }
            finally
            {
                data.Remove(tag);
            }
        }

        private static void Rules(string tag, string[] nodes)
        {
            int parent;
            using (var db = new DataHelper())
            {
                var insert = new SqlInsert(DbSchema.Tags, true);
                insert.AddField(DbSchema.Tags.Name, "parent " + tag);
                // The new tag's Id becomes the parent of the child tag below.
                parent = db.ExecuteIntScalar(insert);
                // The child tag holds the host endpoint, whose id is parsed from its node id as in
                // the status test. Both tag names end in " tag" for Remove.
                db.ExecuteNonQuery(new SqlSimpleClause(string.Format("INSERT INTO Tags (Name, ParentId) VALUES ('child {0}', {1});"
                    + " INSERT INTO TagsEndpoints (TagId, EndpointId) SELECT Id, {2} FROM Tags WHERE Name = 'child {0}'", tag, parent, nodes[1].Substring(1, nodes[1].IndexOf('#') - 1))));
            }

            var state = new MatchesGridState(null, new ProfileSettings()) { Permissions = TagPermissions.All, Nodes = NodesIdsHelper.BuildNodesState(string.Join(",", nodes)) };
            // A page size and offset of 2 ask for the second page, rows three and four.
            state.PageSize = state.Offset = 2;
            // the action name sorts by the action type, the match by its decrypted text
            state.Order.Add(new SqlOrder("ActionName", false));
            state.Order.Add(new SqlOrder("Match", true));
            var summary = new SummaryState { GroupBy = "ActionType", SummaryFields = { "Count" } };
            Assert.Equal(new List<string> { "987-65-4321", "hunter-" + tag }, Matches(GridDataHandler.GetRows(state, summary)));
            // Count holds the total over all pages, not the page's rows.
            Assert.Equal(4, state.Count);
            // the group of the page's first row, summed over the pages before it too
            Assert.Equal(new[] { 0, 2 }, new[] { summary.Groups.Single().Value, summary.Groups.Single().Summaries["Count"] }.Select(Convert.ToInt32));

            // a tag holds the endpoints of the tags under it; viewed without the unmask permission, masked
            state = new MatchesGridState(null, new ProfileSettings()) { Permissions = TagPermissions.View, Nodes = new NodesState(new List<int> { parent }, NodeType.SimpleTag) };
            Assert.Equal(new List<string> { "****4321" }, Matches(GridDataHandler.GetRows(state, null)));
            state = new MatchesGridState(null, new ProfileSettings()) { Permissions = TagPermissions.None, Nodes = new NodesState(new List<int> { parent }, NodeType.SimpleTag) };
            // Without any permission no table is returned at all, not an empty one.
            Assert.Null(GridDataHandler.GetRows(state, null));
        }
    }
}
