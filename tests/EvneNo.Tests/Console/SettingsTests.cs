/*
 * Tests the console's Settings tabs end to end through a signed-in ConsoleClient. The tabs covered
 * are resources and updates, custom colours and company name, data purges and import excludes,
 * endpoint and location-type mappings, directory configuration, and service schedules and jobs.
 * Most actions are Ajax events on named controls. FilterPanel conditions go through full postbacks
 * that carry __VIEWSTATE and the panel's hidden state from one page to the next. Results are
 * checked in the answers' scripts and data, in files under the site's folder, and in the site's
 * database queried with formatted SQL. Several tests restore or delete what they changed, and most
 * names carry the instance's tag so that rows from other runs do not match.
 */
using System;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web;
using EvneNo.ClientSettings.Core;
using Microsoft.Practices.EnterpriseLibrary.Data;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Xunit;

namespace EvneNo.Tests.Console
{
    [Collection("Console")]
    public class SettingsTests
    {
        // The site's own database, beside the tests' (see ConsoleSite).
        private static readonly Database SiteDb = new Database(Regex.Replace(
            ConfigurationManager.ConnectionStrings["EvneNo"].ConnectionString, "Database=([^;]*)", "Database=$1_site"));

        private readonly ConsoleSite site;
        private readonly ConsoleClient client;
        /// <summary>
        /// Eight hex digits of a fresh Guid, placed in every name and value the test writes, so
        /// that the queries match only this instance's rows.
        /// </summary>
        private readonly string tag = Guid.NewGuid().ToString("N").Substring(0, 8);

        public SettingsTests(ConsoleSite site)
        {
            this.site = site;
            // xUnit builds a new instance for each test, so each test works in its own signed-in
            // session.
            client = site.NewClient().Login("admin", "admin");
        }

        private static string Scalar(string sql, params object[] args)
        {
            // Arguments are inserted into the SQL with string.Format, so {0} and {1} in the
            // queries are positional placeholders. Convert.ToString turns a null or DBNull result
            // into an empty string.
            return Convert.ToString(SiteDb.ExecuteScalar(SiteDb.GetSqlStringCommand(string.Format(sql, args))));
        }

        private JObject Ajax(string target, string argument, object extraParams = null, params string[] fields)
        {
            JObject answer = client.Ajax("Default.aspx", target, argument, extraParams, fields);
            // Every Ajax event made through this helper must succeed. On failure the server's
            // errorMessage becomes the assertion's message.
            Assert.True((bool)answer["success"], (string)answer["errorMessage"]);
            return answer;
        }

        private static string Scripts(JObject answer)
        {
            // Joins all returned scripts with newlines, so that one Contains call can search every
            // script of an answer.
            return string.Join("\n", answer["scripts"].Values<string>());
        }

        private JObject Save(string store, object updated, object deleted = null)
        {
            // Posts a store's save with JSON "Updated" and "Deleted" arrays, sending an empty
            // array for whichever is null. The answer is returned without asserting, so a test can
            // check a refusal.
            return client.Ajax("Default.aspx", store, "save", null,
                "data", JsonConvert.SerializeObject(new { Updated = updated ?? new object[0], Deleted = deleted ?? new object[0] }));
        }

        private static string Field(string html, string name)
        {
            // Takes the first tag whose name attribute equals the name and returns its value
            // attribute, HTML-decoded. When either match fails, Groups[1].Value yields an empty
            // string.
            string input = Regex.Match(html, "<[^>]*name=\"" + Regex.Escape(name) + "\"[^>]*>").Value;
            return HttpUtility.HtmlDecode(Regex.Match(input, "value=\"([^\"]*)\"").Groups[1].Value);
        }

        /// <summary>
        /// Shows a FilterPanel, adds a condition "column equals value" and applies it, as its script posts them.
        /// </summary>
        private void ApplyFilter(string panel, string column, string value, string nodes = "")
        {
            // The first postback shows the panel, and the page it returns holds the columns list
            // and hidden state that the next posts need.
            string page = client.PostBack("Default.aspx", null, "__EVENTTARGET", panel + "showFilterImageButton", panel + "selectedNodes", nodes);
            // Searches only after the panel's columnsList, and returns the numeric option value
            // whose label is the column. If the list is missing, IndexOf returns -1 and Substring
            // throws.
            string columnId = Regex.Match(page.Substring(page.IndexOf(panel + "columnsList")), "<option value=\"(\\d+)\">" + column + "<").Groups[1].Value;
            // Adds a condition for that column, carrying over the view state and stateConfig from
            // the previous page.
            page = client.PostBack("Default.aspx", null, "__EVENTTARGET", panel + "addFilterButton", "__VIEWSTATE", Field(page, "__VIEWSTATE"),
                panel + "stateConfig", Field(page, panel + "stateConfig"), panel + "columnsList", columnId, panel + "selectedNodes", nodes);
            // Accepts the filter as a partial postback of the panel's filterUpdatePanel. The first
            // condition row gets operator "0" and the value.
            client.PostBack("Default.aspx", panel + "filterUpdatePanel", "__EVENTTARGET", panel + "acceptButton", "__VIEWSTATE", Field(page, "__VIEWSTATE"),
                panel + "stateConfig", Field(page, panel + "stateConfig"), panel + "stateFilter", Field(page, panel + "stateFilter"), panel + "selectedNodes", nodes,
                panel + "filterList$ctl00$stringOperatorsList", "0", panel + "filterList$ctl00$stringValueTextBox", value);
        }

        [Fact]
        public void ResourcesShowVersionsAndUpdateDefinitionsAndClientFiles()
        {
            // The definitions as the site ships them (the policy editor's file) and a newer one at DefinitionsUpdateUrl.
            string definitions = Path.Combine(site.Folder, "Console", "App_Data", "Definitions.xml");
            // Reads the version of the shipped file, then writes a copy with that version plus one
            // into the site's Content folder, where the update is fetched from.
            long version = Definitions.FromFile(definitions).Version;
            File.WriteAllText(Path.Combine(site.Folder, "Console", "Content", "Definitions.xml"),
                File.ReadAllText(definitions).Replace("Version=\"" + version + "\"", "Version=\"" + (version + 1) + "\""));

            // Activating the panel shows the current version. Updating shows version plus one, and
            // the file in App_Data is then rewritten with the new version.
            Assert.Contains("yourDefinitionsVersionLabel.setText(\"" + version + "\")", Scripts(Ajax("settingsResources$panel", "Activate")));
            Assert.Contains("setText(\"" + (version + 1) + "\")", Scripts(Ajax("settingsResources$updateDefinitions", "Click")));
            Assert.Equal(version + 1, Definitions.FromFile(definitions).Version);

            // The software check must report client 5.1.2 and a new data file. Updating both
            // writes the LatestSoftwareVersion row, with the version stored as "5;1;2", and puts
            // the numbered .dat file in the site's Content folder.
            JObject check = Ajax("settingsResources$updateSoftwareVersionButton", "Click");
            Assert.Equal("5.1.2", (string)check["extraParamsResponse"]["cliVersion"]);
            Assert.Equal("true", (string)check["extraParamsResponse"]["isNewDat"]);
            Ajax("clientUpdate$updateClientButton", "Click", new { updateClient = "true", updateDat = "true" });
            Assert.Equal("5;1;2 120 EvneNoClient.5.1.2.exe", Scalar("SELECT concat_ws(' ', EntVersion, EntVersionDat, FileName) FROM LatestSoftwareVersion"));
            Assert.True(File.Exists(Path.Combine(site.Folder, "Content", "EvneNoClient.120.dat")));
            Assert.Contains("clientVersionLabel.setText(\"5.1.2\")", Scripts(Ajax("settingsResources$panel", "Activate")));
        }

        [Fact]
        public void CustomColoursTimestampsAndCompanyNameAreKeptPerUserAndGlobally()
        {
            // Only Shred differs from the other colours, so reading back shredColor shows that the
            // saved set, and not a default, was loaded.
            var colours = new { None = "#112233", Quarantine = "#112233", Ignore = "#112233", Recycle = "#112233", Scrub = "#112233", Secure = "#112233", Shred = "#445566", Default = "#000000" };
            // Posts the colours as the Select event's extra parameters. The local-time checkbox is
            // then cleared and the company name saved globally.
            Ajax("settingsCustom$ctl19", "Select", colours);
            Ajax("settingsCustom$dataLocalTimeCheckbox", "Check", null, "settingsCustom$dataLocalTimeCheckbox", "false");
            Ajax("settingsCustom$saveGlobalSettingsButton", "Click", null, "settingsCustom$companyNameTextField", "Company " + tag);

            // A new session reads them from the database.
            JObject stored = site.NewClient().Login("admin", "admin").Ajax("Default.aspx", "settingsCustom$panel", "Activate");
            Assert.Equal("#445566", (string)stored["extraParamsResponse"]["shredColor"]);
            Assert.Contains("dataLocalTimeCheckbox.setValue(false)", Scripts(stored));
            Assert.Contains("Company " + tag, Scripts(stored));

            // Resetting answers with the default Shred colour. The checkbox and the company name
            // are then restored, and afterwards no WebProfiles row may match either pattern.
            Assert.Equal("#008000", (string)Ajax("settingsCustom$resetColorsButton", "Click")["extraParamsResponse"]["shredColor"]);
            Ajax("settingsCustom$dataLocalTimeCheckbox", "Check", null, "settingsCustom$dataLocalTimeCheckbox", "true");
            Ajax("settingsCustom$saveGlobalSettingsButton", "Click", null, "settingsCustom$companyNameTextField", "EvneNo");
            Assert.Equal("0", Scalar("SELECT count(*) FROM WebProfiles WHERE Settings LIKE '%Company {0}%' OR Settings LIKE '%>4478310<%'", tag));
        }

        [Fact]
        public void DataPurgesAreQueuedForTheServiceAndExcludesListedAndRemoved()
        {
            // Counts queued purge jobs, Type 2 with a definition, for one Info value. Counts are
            // taken before each action, because jobs from other runs may already be queued.
            const string Purges = "SELECT count(*) FROM ServiceJobs WHERE Type = 2 AND Info = '{0}' AND Definition IS NOT NULL";
            int logPurges = int.Parse(Scalar(Purges, "LogData")), matchPurges = int.Parse(Scalar(Purges, "MatchData"));

            // Applying the purge panel's filter queues exactly one LogData purge job.
            ApplyFilter("settingsData$purgeLogData$", "Endpoint Name", "purged-" + tag);
            Assert.Equal(logPurges + 1, int.Parse(Scalar(Purges, "LogData")));

            // The match grid's filter, then "purge the filtered rows".
            ApplyFilter("matchDataControl$filterPanel$", "Endpoint Name", "purged-" + tag, "0");
            Assert.True((bool)client.AjaxMethod("Default.aspx", "Page.PurgeFilteredRows", new[] { "matchDataControl_filterPanel" })["data"]);
            Assert.Equal(matchPurges + 1, int.Parse(Scalar(Purges, "MatchData")));

            // Exclude rows are inserted directly, with the match encrypted in SQL. Each store's
            // refresh must show its row, with the match text readable.
            string log = Scalar("INSERT INTO LogDataImportExclude (Message) VALUES ('noise {0}') RETURNING Id", tag);
            string match = Scalar("INSERT INTO MatchDataImportExclude (Match, Location) VALUES (EncryptByPassPhrase('evneno local pass phrase', 'secret {0}'), 'loc {0}') RETURNING Id", tag);
            Assert.Contains("noise " + tag, Ajax("settingsData$logsExcludesStore", "refresh")["data"].ToString());
            Assert.Contains("secret " + tag, Ajax("settingsData$matchesExcludesStore", "refresh")["data"].ToString());
            // Deleting each row by Id through its store removes both rows, so the summed count is
            // "0".
            Save("settingsData$logsExcludesStore", null, new[] { new { Id = int.Parse(log) } });
            Save("settingsData$matchesExcludesStore", null, new[] { new { Id = int.Parse(match) } });
            Assert.Equal("0", Scalar("SELECT (SELECT count(*) FROM LogDataImportExclude WHERE Id = {0}) + (SELECT count(*) FROM MatchDataImportExclude WHERE Id = {1})", log, match));
        }

        [Fact]
        public void MappingsAreAddedEditedAndDeletedAndOneWithoutLocationAndEndpointNameIsRefused()
        {
            const string Store = "settingsMappings$endpointsMapStore";
            // A negative Id marks a new record. The saved row must link to the endpoint named in
            // Endpoint and keep Remap as 1.
            Assert.True((bool)Save(Store, new[] { new { Id = -1, Location = "host-" + tag, EndpointName = "", Endpoint = "target-" + tag, Remap = true } })["success"]);
            string id = Scalar("SELECT m.Id FROM EndpointsMappings m JOIN Endpoints e ON e.Id = m.EndpointId WHERE m.Location = 'host-{0}' AND e.Name = 'target-{0}' AND m.Remap = 1", tag);
            Assert.Contains("target-" + tag, Ajax(Store, "refresh", null, "sort", "Location", "dir", "ASC")["data"].ToString());

            // Editing by the real Id swaps the location for an endpoint name, changes the endpoint
            // and turns Remap off. concat_ws joins the three stored values with spaces.
            Save(Store, new[] { new { Id = int.Parse(id), Location = "", EndpointName = "pc-" + tag, Endpoint = "other-" + tag, Remap = false } });
            Assert.Equal("pc-" + tag + " other-" + tag + " 0", Scalar("SELECT concat_ws(' ', m.EndpointName, e.Name, m.Remap) FROM EndpointsMappings m JOIN Endpoints e ON e.Id = m.EndpointId WHERE m.Id = {0}", id));

            // A record with both the location and the endpoint name empty is refused with this
            // message.
            JObject refused = Save(Store, new[] { new { Id = -2, Location = "", EndpointName = "", Endpoint = "target-" + tag, Remap = true } });
            Assert.Equal("The location and endpoint name cannot be both empty.", (string)refused["errorMessage"]);

            Save(Store, null, new[] { new { Id = int.Parse(id) } });
            Assert.Equal("0", Scalar("SELECT count(*) FROM EndpointsMappings WHERE Id = {0}", id));

            // The location types' mappings: listed by type, switched off.
            string type = Scalar("INSERT INTO LocationFileTypes (Name) VALUES ('type {0}') RETURNING Id", tag);
            string mapping = Scalar("INSERT INTO LocationFileTypeMappings (Name, LocationFileTypeId) VALUES ('.{0}', {1}) RETURNING Id", tag, type);
            Assert.Contains("type " + tag, Ajax("settingsMappings$locMapToStore", "refresh")["data"].ToString());
            Assert.Contains("." + tag, Ajax("settingsMappings$locMapStore", "refresh", new { id = type })["data"].ToString());
            Save("settingsMappings$locMapStore", new[] { new { Id = int.Parse(mapping), Name = "." + tag, Active = false } });
            Assert.Equal("0", Scalar("SELECT Active FROM LocationFileTypeMappings WHERE Id = {0}", mapping));
        }

        [Fact]
        public void ADConfigurationIsSavedInTheConsoleConfigurationAndReadBack()
        {
            const string AD = "settingsAD$";
            // Builds the directory form's field name and value pairs. Only the path, the
            // allow-tags flag and the computer name attribute vary, and the OU attribute is always
            // sent empty.
            Func<string, string, string, string[]> fields = (path, allow, attribute) => new[] { AD + "pathTextField", path, AD + "userTextField", "cn=admin," + tag,
                AD + "passTextField", "secret", AD + "allowLdapTagsCheckBox", allow, AD + "authTextField", "None", AD + "compRDNTextField", "ou=Computers",
                AD + "computerNameAttrTextField", attribute, AD + "ouNameAttrTextField", "", AD + "deferOnEditCheckBox", "true" };
            // Saving writes the path into the Console folder's web.config.
            Ajax(AD + "saveButton", "Click", null, fields("LDAP://127.0.0.1:38389/dc=" + tag, "true", "cn"));
            Assert.Contains("path=\"LDAP://127.0.0.1:38389/dc=" + tag + "\"", File.ReadAllText(Path.Combine(site.Folder, "Console", "web.config")));

            // A new session must read the values back, and the empty OU attribute comes back as
            // "name".
            string read = Scripts(site.NewClient().Login("admin", "admin").Ajax("Default.aspx", AD + "panel", "Activate"));
            foreach (string value in new[] { "pathTextField.setValue(\"LDAP://127.0.0.1:38389/dc=" + tag, "allowLdapTagsCheckBox.setValue(true)",
                "authTextField.setValue(\"None\")", "computerNameAttrTextField.setValue(\"cn\")", "ouNameAttrTextField.setValue(\"name\")", "deferOnEditCheckBox.setValue(true)" })
                Assert.Contains(value, read);

            // Back to no directory, as the site starts.
            Ajax(AD + "saveButton", "Click", null, fields("", "false", ""));
        }

        [Fact]
        public void ServiceSchedulesAreAddedEditedAndDeletedAndQueuedJobsListed()
        {
            const string Dialog = "editServiceSchedule$", Schedule = Dialog + "schedule$";
            // An id of "0" opens the dialog to add a schedule. Saving it creates a type 32 job run
            // daily every 2 days.
            Assert.Contains("setTitle(\"Add Schedule\")", Scripts(Ajax(Dialog + "dialog", "BeforeShow", new { id = "0" })));
            Ajax(Dialog + "okButton", "Click", new { id = "0" }, Dialog + "jobTypeComboBox", "32", Schedule + "startDateField", "2024-01-02",
                Schedule + "startTimeField", "10:30", Schedule + "onceRadio", "false", Schedule + "dailyRadio", "true", Schedule + "dayRecurNumberField", "2");
            // max(Id) picks the newest matching schedule, since rows from earlier runs may match
            // the same query.
            string id = Scalar("SELECT max(s.Id) FROM ServiceSchedules s JOIN ServiceJobs j ON j.Id = s.ServiceJobId WHERE j.Type = 32 AND s.Definition LIKE '%DaysInterval>2<%'");
            Assert.Contains("Every 2 day(s), from 01/02/2024 10:30", Ajax("settingsService$storeSchedules", "refresh")["data"].ToString());

            // Reopening with the schedule's id restores its job type. The edit then makes it a
            // type 128 weekly Monday schedule that repeats every 90 with unit "1" for a duration
            // of 1 with unit "3".
            Assert.Contains("jobTypeComboBox.setValue(\"32\")", Scripts(Ajax(Dialog + "dialog", "BeforeShow", new { id })));
            Ajax(Dialog + "okButton", "Click", new { id }, Dialog + "jobTypeComboBox", "128", Schedule + "onceRadio", "false", Schedule + "weeklyRadio", "true",
                Schedule + "weekRecurNumberField", "1", Schedule + "monCheckbox", "true", Schedule + "repetitionFieldSet", "true",
                Schedule + "repeatNumberField", "90", Schedule + "repeatComboBox", "1", Schedule + "durationNumberField", "1", Schedule + "durationComboBox", "3");
            Assert.Equal("128", Scalar("SELECT j.Type FROM ServiceSchedules s JOIN ServiceJobs j ON j.Id = s.ServiceJobId WHERE s.Id = {0} AND s.Definition LIKE '%Monday%'", id));
            Assert.Contains("repeatNumberField.setValue(\"90\")", Scripts(Ajax(Dialog + "dialog", "BeforeShow", new { id }))); // ninety minutes, not one hour

            // Queued jobs: those with a definition that no schedule runs.
            string queued = Scalar("INSERT INTO ServiceJobs (Type, Definition, Info) VALUES (2, '\\x00', 'queued {0}') RETURNING Id", tag);
            Scalar("WITH j AS (INSERT INTO ServiceJobs (Type, Definition, Info) VALUES (8, '\\x00', 'scheduled {0}') RETURNING Id) INSERT INTO ServiceSchedules (ServiceJobId, Definition) SELECT Id, '<x/>' FROM j RETURNING Id", tag);
            string jobs = Ajax("settingsService$storeJobs", "refresh")["data"].ToString();
            Assert.Contains("queued " + tag, jobs);
            Assert.DoesNotContain("scheduled " + tag, jobs);

            // Deleting the queued job and the schedule through their stores removes both rows, so
            // the summed count is "0".
            Save("settingsService$storeJobs", null, new[] { new { Id = int.Parse(queued) } });
            Save("settingsService$storeSchedules", null, new[] { new { Id = int.Parse(id) } });
            Assert.Equal("0", Scalar("SELECT (SELECT count(*) FROM ServiceSchedules WHERE Id = {0}) + (SELECT count(*) FROM ServiceJobs WHERE Id = {1})", id, queued));
        }
    }
}
