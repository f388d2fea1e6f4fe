/*
 * Tests of the console's filters and reports, plus unit tests of the SQL that filter groups
 * produce. Each FiltersReportsTests test imports fresh data whose endpoint names and paths carry a
 * random tag, so its rows can be told apart from those other tests leave on the shared site.
 * FilterPanelForm drives the filter panel through partial postbacks, carrying view state and
 * hidden fields from each answer into the next request. Rows, Chart and ReportsTree read a grid
 * store, a report chart and the reports tree through ajax calls. FilterSqlTests builds FilterGroup
 * objects directly and compares GetSql output with literal SQL.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using EvneNo.Console.Processing.Filtering;
using EvneNo.Server.Data.SqlBuilder;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Xunit;

namespace EvneNo.Tests.Console
{
    /// <summary>
    /// Shares the ConsoleSite fixture with the other classes of the Console collection, so xUnit
    /// does not run them in parallel.
    /// </summary>
    [Collection("Console")]
    public class FiltersReportsTests
    {
        private readonly ConsoleSite site;
        /// <summary>
        /// The first eight hex characters of a new GUID, different for each test instance. Imports
        /// embed it in names, paths and ids.
        /// </summary>
        private readonly string tag = Guid.NewGuid().ToString("N").Substring(0, 8);

        public FiltersReportsTests(ConsoleSite site)
        {
            this.site = site;
        }

        /// <summary>
        /// Imports, as the services do, into the site's database: endpoints AGENT-tag and HOST-tag,
        /// five matches (Social Security Numbers counted 2 in C:\tag\a.txt and 3 in C:\tag\b.txt on AGENT, 1 in
        /// D:\tag\x.doc on HOST; a Credit Card Number counted 1 in C:\tag\a.txt; a Mother's Maiden Name in D:\tag\x.doc) and three log lines of AGENT (Error
        /// 2024-01-02, Error 2024-01-05, Debug 2024-01-06).
        /// </summary>
        private void Import()
        {
            // Replaces {0} with the tag in endpoint names, paths and location ids. The remaining
            // arguments give a new id, a user, the log file's endpoint AGENT-tag, a flags value
            // and three log lines.
            site.Data.Import(string.Format(@"
CREATE TABLE dataver (Version integer); INSERT INTO dataver VALUES (5);
CREATE TABLE searchdetails (name text, value text); INSERT INTO searchdetails VALUES ('searchusername', 'alice');
CREATE TABLE endpoints (endpointid integer, endpointname text, ipaddress text, macaddress text, version text, platform text);
INSERT INTO endpoints VALUES (1, 'AGENT-{0}', NULL, NULL, '5.0', 'Windows'), (2, 'HOST-{0}', NULL, NULL, NULL, NULL);
CREATE TABLE locations (locationid integer, endpointid integer, location text, createdate integer, modifydate integer, accessdate integer,
  filesize integer, fileowner text, fileattributes integer, internaltype integer, filetype text, locationdistinctid text);
INSERT INTO locations VALUES (1, 1, 'C:\{0}\a.txt', NULL, NULL, NULL, 1, NULL, NULL, 9, NULL, 'L1-{0}'),
  (2, 1, 'C:\{0}\b.txt', NULL, NULL, NULL, 1, NULL, NULL, 9, NULL, 'L2-{0}'), (3, 2, 'D:\{0}\x.doc', NULL, NULL, NULL, 1, NULL, NULL, 9, NULL, 'L3-{0}');
CREATE TABLE matches (matchid integer, locationid integer, match text, identitytype integer, instances integer, matchdistinctid text);
INSERT INTO matches VALUES (1, 1, '123-45-6789', 1, 2, 'M1'), (2, 1, '4111111111111111', 2, 1, 'M2'), (3, 2, '987-65-4320', 1, 3, 'M3'),
  (4, 3, '987-65-4321', 1, 1, 'M4'), (5, 3, 'Smith', 11, 1, 'M5');
CREATE TABLE actions (locationdistinctid text, matchdistinctid text, actiontime text, actiontype integer);", tag), Guid.NewGuid(), "bob", "AGENT-" + tag, 7,
                "2024-01-02 10:00:00,Error,disk full\r\n2024-01-05 10:00:00,Error,disk error\r\n2024-01-06 10:00:00,Debug,step 1\r\n");
        }

        /// <summary>
        /// Ids of seeded reports, used as tree ids and as report data. The drill-down id is joined
        /// to ByType when drilling into a slice.
        /// </summary>
        private const string ByType = "8d0f3a52-3c1e-4b6e-9a51-000000000031", ByEndpoint = "8d0f3a52-3c1e-4b6e-9a51-000000000033",
            LogByDay = "8d0f3a52-3c1e-4b6e-9a51-000000000034", TypeDrillDown = "8d0f3a52-3c1e-4b6e-9a51-000000000032";

        /// <summary>
        /// A filter panel (Controls/FilterPanel) as the browser drives it: partial postbacks of its update panels that
        /// carry its hidden state and the view state back.
        /// </summary>
        private class FilterPanelForm
        {
            private readonly ConsoleClient client;
            private readonly string prefix;
            /// <summary>
            /// Hidden fields and view state from the last answer. They are posted back with the
            /// next request unless the caller passes that same field.
            /// </summary>
            private readonly Dictionary<string, string> state = new Dictionary<string, string>();

            public FilterPanelForm(ConsoleClient client, string prefix, string nodes)
            {
                this.client = client;
                this.prefix = prefix;
                // The first view state comes from a full GET of the page.
                state["__VIEWSTATE"] = Regex.Match(client.Get("Default.aspx"), "id=\"__VIEWSTATE\" value=\"([^\"]*)\"").Groups[1].Value;
                // Opens the panel by clicking its show button with the selected tree nodes, which
                // also fills Html for the Option lookups that follow.
                Html = Send("showFilterButtonUpdatePanel", "showFilterImageButton", "selectedNodes", nodes);
            }

            /// <summary>The filter panel's HTML as the last answer rendered it.</summary>
            public string Html { get; private set; }

            /// <summary>Posts the fields (names below the panel) with a click on the control.</summary>
            public string Post(string control, params string[] fields)
            {
                // Every post targets the filter update panel, and its rendered content replaces
                // Html.
                return Html = Send("filterUpdatePanel", control, fields);
            }

            /// <summary>Adds a condition on the column with the fields of the conditions before it.</summary>
            public string Add(string column, params string[] fields)
            {
                // Chooses the column by the option value shown in the current Html, so Add depends
                // on what the previous answer rendered.
                return Post("addFilterButton", new[] { "columnsList", Option(column) }.Concat(fields).ToArray());
            }

            /// <summary>Picks the values of the list condition in the list dialog.</summary>
            public void Pick(int condition, params string[] values)
            {
                // Builds the button name as ctl0 plus the condition index, the form that item
                // indexes 0 to 9 take.
                Post("filterList$ctl0" + condition + "$showListButton");
                // Turns the values into option ids using the list dialog just rendered, and posts
                // them comma-separated in panelsInfo.
                Post("acceptListButton", "panelsInfo", string.Join(",", values.Select(Option)));
            }

            public string Option(string text)
            {
                // Finds the option whose text is the HTML-encoded text and answers its numeric
                // value. An unknown text gives an empty string.
                return HttpUtility.HtmlDecode(Regex.Match(Html, "<option[^>]*value=\"(\\d+)\">" + Regex.Escape(HttpUtility.HtmlEncode(text)) + "</option>").Groups[1].Value);
            }

            private string Send(string panel, string control, params string[] fields)
            {
                var form = new List<string> { "__EVENTTARGET", prefix + control, "__EVENTARGUMENT", string.Empty };
                // Keeps stored fields except those the caller passes. Only the even-indexed
                // entries of fields are names, and they are compared with the prefix added.
                foreach (var field in state.Where(f => !fields.Where((name, i) => i % 2 == 0).Any(name => prefix + name == f.Key)))
                    form.AddRange(new[] { field.Key, field.Value });
                // Caller fields go last, each name prefixed, so fields must come in name/value
                // pairs.
                for (int i = 0; i < fields.Length; i += 2)
                    form.AddRange(new[] { prefix + fields[i], fields[i + 1] });

                // the delta: length|type|id|content| for each part
                string answer = client.PostBack("Default.aspx", prefix + panel, form.ToArray()), html = string.Empty;
                // Each part reads length|type|id|content|, where length counts only the content.
                // For example, "3|updatePanel|p|abc|" moves at by 1 + 11 + 1 + 3 + 4 = 20, the 4
                // being the separators.
                for (int at = 0; at < answer.Length;)
                {
                    // Splitting into at most four pieces keeps any bars of the content in the last
                    // piece, which is then cut to the stated length.
                    string[] head = answer.Substring(at).Split(new[] { '|' }, 4);
                    string content = head[3].Substring(0, int.Parse(head[0]));
                    at += head[0].Length + head[1].Length + head[2].Length + content.Length + 4;
                    // A part of type error means the server failed the postback.
                    Assert.NotEqual("error", head[1]);
                    // Of the hiddenField parts, only the view state is kept; the others are
                    // skipped.
                    if (head[1] == "hiddenField" && head[2] == "__VIEWSTATE")
                        state[head[2]] = content;
                    else if (head[1] == "updatePanel")
                    {
                        html += content;
                        // Hidden inputs rendered inside a panel update the state. One without a
                        // value attribute is stored as an empty string.
                        foreach (Match hidden in Regex.Matches(content, "<input type=\"hidden\"[^>]* name=\"([^\"]*)\"(?: value=\"([^\"]*)\")?"))
                            state[hidden.Groups[1].Value] = HttpUtility.HtmlDecode(hidden.Groups[2].Value);
                    }
                }
                // The contents of all update panels are concatenated in the order of the answer.
                return html;
            }
        }

        private static JArray Rows(ConsoleClient client, string store, string data, string filter, params string[] fields)
        {
            // Refreshes the store's first 100 rows for the given data, either a tree node or a
            // report id, and the given filter key. Extra fields such as sort and dir follow.
            JObject answer = client.Ajax("Default.aspx", store, "refresh", new { data, filter },
                new[] { "start", "0", "limit", "100" }.Concat(fields).ToArray());
            Assert.True((bool)answer["success"], (string)answer["errorMessage"]);
            return (JArray)answer["data"];
        }

        private static string Chart(ConsoleClient client, string report, string filter)
        {
            // Calls Reports.GetChartData with the report, the filter and 300. The chart XML
            // arrives URL-encoded in FlashVars.chart_data.
            JObject answer = client.AjaxMethod("Default.aspx", "Reports.GetChartData", new object[] { report, filter, 300 });
            Assert.True(answer["data"].HasValues && (bool)answer["data"]["HasData"], answer.ToString());
            return HttpUtility.UrlDecode((string)answer["data"]["FlashVars"]["chart_data"]);
        }

        private static JArray ReportsTree(ConsoleClient client)
        {
            // Loads the root node of the reports tree with an empty filter and answers its
            // folders.
            return (JArray)client.Ajax("Default.aspx", "reportsTreeControl$tree", "NodeLoad", new { filter = string.Empty }, "node", "root")["data"];
        }

        [Fact]
        public void FilterOfEachConditionTypeNarrowsTheMatchAndLogGrids()
        {
            Import();
            ConsoleClient client = site.NewClient().Login("admin", "admin");

            var panel = new FilterPanelForm(client, "matchDataControl$filterPanel$", "0");
            panel.Add("Endpoint Name");
            // Each Add also posts the value of the condition added before it, here the tag typed
            // into the Endpoint Name condition.
            panel.Add("Count", "filterList$ctl00$stringValueTextBox", tag);
            // Sets the Count condition's operator to option 2 and its value to 2, which the
            // comment below reads as Count >= 2.
            panel.Add("Match Types", "filterList$ctl01$intOperatorsList", "2", "filterList$ctl01$intValueTextBox", "2");
            // Picks the match type for the third condition, index 2.
            panel.Pick(2, "Social Security Number");
            panel.Add("Location");
            panel.Post("acceptButton");
            // Endpoint Name contains tag, Count >= 2, Match Types in (SSN); the empty Location condition is left out
            var rows = Rows(client, "matchDataControl$store", "0", "matchDataControl_filterPanel");
            // Of the tag's matches, only the SSN rows counted 2 and 3 remain. The HOST SSN counted
            // 1 and the credit card counted 1 drop out.
            Assert.Equal(new[] { 2, 3 }, rows.Select(r => (int)r["Count"]).OrderBy(c => c));

            panel = new FilterPanelForm(client, "logDataControl$filterPanel$", "0");
            panel.Add("Message");
            // Clearing removes every condition, so the panel renders no first condition's
            // controls.
            panel.Post("clearButton");
            Assert.DoesNotContain("filterList$ctl00", panel.Html);
            panel.Add("Endpoint Name");
            panel.Add("Date", "filterList$ctl00$stringValueTextBox", tag);
            // Sets the date condition's operator to option 1. Its value comes with the accept
            // click, after which only the two log lines after that day remain.
            panel.Add("Message", "filterList$ctl01$dateOperatorsList", "1");
            panel.Post("acceptButton", "filterList$ctl01$stringValueTextBox", "2024-01-04");
            Assert.Equal(new[] { "disk error", "step 1" }, Rows(client, "logDataControl$store", "0", "logDataControl_filterPanel")
                .Select(r => (string)r["Message"]).OrderBy(m => m));
        }

        [Fact]
        public void FilterIsSavedAsAReportReloadedFromTheTreeAndDeleted()
        {
            Import();
            ConsoleClient client = site.NewClient().Login("admin", "admin");

            var panel = new FilterPanelForm(client, "reportsControl$filterPanel$", ByType);
            panel.Add("Location");
            // Sets string operator option 4 with the tag's C: folder, and the rows below are the
            // two files under it.
            panel.Add("Match Types", "filterList$ctl00$stringOperatorsList", "4", "filterList$ctl00$stringValueTextBox", "C:\\" + tag);
            panel.Pick(1, "Social Security Number");
            panel.Post("saveFilterLink");
            // Saves the filter under a tagged title with Public access.
            panel.Post("okSaveFilterButton", "saveFilterTitle", "SSN on " + tag, "saveFilterAccessList", "Public");

            JToken saved = ReportsTree(client).Single(folder => (string)folder["text"] == "Saved Reports")["children"]
                .Single(report => (string)report["text"] == "SSN on " + tag);
            // A saved filter's id is the base report's id, then a hash sign, then more text.
            Assert.StartsWith(ByType + "#", (string)saved["id"]);
            // Loading the saved id with no filter applies the stored conditions. SSN in files
            // under the C: folder leaves a.txt and b.txt.
            Assert.Equal(new[] { "C:\\" + tag + "\\a.txt", "C:\\" + tag + "\\b.txt" }, Rows(client, "reportsControl$store", (string)saved["id"], string.Empty)
                .Select(r => (string)r["Location"]).OrderBy(l => l));
            // The saved by-type chart holds a single SSN slice of 2.
            Assert.Matches("^<pie><slice title=\"Social Security Number\" [^>]*>2</slice></pie>$", Chart(client, (string)saved["id"], string.Empty));

            Assert.True((bool)client.AjaxMethod("Default.aspx", "ReportsTree.RemoveReport", new[] { (string)saved["id"] })["success"]);
            Assert.DoesNotContain("SSN on " + tag, ReportsTree(client).ToString());
        }

        [Fact]
        public void SeededReportsShowTheirGridsChartsAndDrillDown()
        {
            Import();
            ConsoleClient client = site.NewClient().Login("admin", "admin");

            JToken folder = ReportsTree(client).Single(f => (string)f["text"] == "Reports");
            JToken set = folder["children"].Single(n => (string)n["text"] == "Matches");
            // The Matches node's Config is a JSON array of its reports, in order.
            Assert.Equal(new[] { "By Type", "By Endpoint" }, JArray.Parse((string)set["Config"]).Select(r => (string)r["Title"]));
            Assert.Equal(LogByDay, (string)folder["children"].Single(n => (string)n["text"] == "Log Messages by Day")["id"]);

            // In the by-endpoint chart, AGENT has 3 matches: two SSN and one credit card.
            Assert.Contains("<slice title=\"AGENT-" + tag + "\" url=\"Melviza.ChartInfo.Current.setRenderInfo('');\">3</slice>", Chart(client, ByEndpoint, string.Empty));
            // In the by-type chart, each slice carries escaped JSON that names the drill-down
            // report and the slice's match type.
            Assert.Contains("{\\&quot;ReportId\\&quot;:\\&quot;" + TypeDrillDown + "\\&quot;,\\&quot;DrillOn\\&quot;:\\&quot;Social Security Number\\&quot;}", Chart(client, ByType, string.Empty));
            // Count and type of AGENT's rows are one credit card count and the two SSN counts.
            Assert.Equal(new[] { "1 Credit Card Number", "2 Social Security Number", "3 Social Security Number" },
                Rows(client, "reportsControl$store", ByType, string.Empty).Where(r => (string)r["Endpoint"] == "AGENT-" + tag)
                .Select(r => r["Count"] + " " + r["MatchType"]).OrderBy(r => r));

            // drilled down on a slice: the matches of that type
            string drillDown = ByType + "|" + TypeDrillDown + "|Social Security Number";
            // Within SSN, AGENT has 2 matches in the drill-down chart.
            Assert.Contains("<slice title=\"AGENT-" + tag + "\" url=\"Melviza.ChartInfo.Current.setRenderInfo('');\">2</slice>", Chart(client, drillDown, string.Empty));
            // The SSN drill-down rows are two on AGENT and one on HOST.
            Assert.Equal(new[] { "AGENT-" + tag, "AGENT-" + tag, "HOST-" + tag }, Rows(client, "reportsControl$store", drillDown, string.Empty)
                .Where(r => ((string)r["Endpoint"]).EndsWith(tag)).Select(r => (string)r["Endpoint"]).OrderBy(e => e));
            // A different slice value drills into its own type, found only on HOST.
            Assert.Equal(new[] { "HOST-" + tag }, Rows(client, "reportsControl$store", ByType + "|" + TypeDrillDown + "|Mother's Maiden Name", string.Empty)
                .Where(r => ((string)r["Endpoint"]).EndsWith(tag)).Select(r => (string)r["Endpoint"]));

            // the log report's own select, sorted by a column mapped to its expression
            Assert.Equal(new[] { "step 1", "disk error", "disk full" }, Rows(client, "reportsControl$store", LogByDay, string.Empty, "sort", "Timestamp", "dir", "DESC")
                .Where(r => (string)r["Endpoint"] == "AGENT-" + tag).Select(r => (string)r["Message"]));
            // On the day axis, each value's id is the start of its day and its text a short label.
            Assert.Contains("<value xid=\"01/05/2024 00:00:00\">05-Jan-24</value>", Chart(client, LogByDay, string.Empty));
            // the grid takes its columns from the report's column set
            JObject configured = client.Ajax("Default.aspx", "reportsControl$store", "refresh", new { data = LogByDay, configure = "true" }, "start", "0", "limit", "1");
            // Asking the store to configure answers scripts that reconfigure the grid from the
            // report's column set, starting with Time mapped to Timestamp.
            Assert.Contains("reportsControl_grid.reconfigure([{\"header\":\"Time\",\"dataIndex\":\"Timestamp\",\"hidden\":false},{\"header\":\"Endpoint\"",
                string.Concat(configured["scripts"].Select(script => (string)script)));
        }

        [Fact]
        public void SeededReportGridsExportEachValueUnderItsOwnTitle()
        {
            Import();
            ConsoleClient client = site.NewClient().Login("admin", "admin");
            // the export of the columns of those titles, as the export dialog asks for the columns of the grid that the report configures
            Func<string, string[], string[]> export = (report, titles) =>
            {
                JObject configured = client.Ajax("Default.aspx", "reportsControl$store", "refresh", new { data = report, configure = "true" }, "start", "0", "limit", "1");
                // Collects the header titles in the order the reconfigure script lists them, so a
                // title's index is its column number.
                var headers = Regex.Matches(string.Concat(configured["scripts"].Select(script => (string)script)), "\"header\":\"([^\"]*)\"").Cast<Match>().Select(m => m.Groups[1].Value).ToList();
                // Data is the report id with flags False and True. A title not found gives index
                // -1.
                var request = new { ExportId = "reportsControl_grid", Format = "CSV", Range = "All", Data = new[] { report, "False", "True" }, ColumnsOrder = titles.Select(title => headers.IndexOf(title)) };
                string fileName;
                byte[] csv = client.Download("Default.aspx", out fileName, "__EVENTTARGET", "export$okButton", "__EVENTARGUMENT", "Click",
                    "extraParams", JsonConvert.SerializeObject(new { data = JsonConvert.SerializeObject(request), schedule = false }));
                // Keeps only lines carrying this test's tag, dropping rows from other imports on
                // the shared site.
                return Encoding.UTF8.GetString(csv).Split(new[] { "\r\n", "\n" }, StringSplitOptions.RemoveEmptyEntries).Where(line => line.Contains(tag)).ToArray();
            };

            // The by-type export shows the endpoint, the search user and a location type of
            // Unknown for a location with no file type.
            Assert.Contains("\"AGENT-" + tag + "\",\"alice\",\"Unknown\"", export(ByType, new[] { "Endpoint", "User", "Location Type" }));
            Assert.Contains("\"01/02/2024 10:00:00\",\"AGENT-" + tag + "\",\"disk full\"", export(LogByDay, new[] { "Time", "Endpoint", "Message" }));
        }
    }

    /// <summary>
    /// The filter conditions' SQL (FilterGroup.GetSql over the columns' expressions).
    /// </summary>
    public class FilterSqlTests
    {
        /// <summary>
        /// Maps column ids to SQL expressions, so an item's id picks its expression: 1 Count, 2
        /// Name, 3 Time, 4 TypeId.
        /// </summary>
        private static readonly Dictionary<int, string> Columns = new Dictionary<int, string> { { 1, "T.Count" }, { 2, "T.Name" }, { 3, "T.Time" }, { 4, "T.TypeId" } };

        private static string Sql(FilterGroup filter)
        {
            return filter.GetSql(Columns, null).ToString();
        }

        private static DateFilterCondition Date(DateConditionOperator op, string value)
        {
            return new DateFilterCondition(new DateFilterItem(3, "Time")) { Operator = op, Value = value };
        }

        [Fact]
        public void ConditionsOfEachTypeTakeTheirOperatorsAndEmptyValuesAreLeftOut()
        {
            var filter = new FilterGroup();
            filter.Conditions.Add(new IntFilterCondition(new IntFilterItem(1, "Count")) { Operator = IntConditionOperator.Less, Value = 5 });
            filter.Conditions.Add(new StringFilterCondition(new StringFilterItem(2, "Name")) { Operator = StringConditionOperator.DoesNotBeginWith, Value = "O'B" });
            // A string condition without a value is left out of the SQL.
            filter.Conditions.Add(new StringFilterCondition(new StringFilterItem(2, "Name")));
            filter.Conditions.Add(new ListFilterCondition(new ListFilterItem(4, "Types")) { Operator = ListConditionOperator.DoesNotContain, Value = new List<int> { 1, 3 } });
            // A list condition without values is left out as well.
            filter.Conditions.Add(new ListFilterCondition(new ListFilterItem(4, "Types")));
            // A date that does not parse is left out too.
            filter.Conditions.Add(Date(DateConditionOperator.On, "not a date"));

            // Conditions are joined with AND inside one parenthesis after a leading space. The
            // quote in O'B is doubled, and does-not-begin-with puts % only at the end.
            Assert.Equal(" (T.Count<5 AND T.Name NOT LIKE N'O''B%' AND T.TypeId NOT IN (1,3))", Sql(filter));
        }

        [Fact]
        public void DatesBecomeRangesOfWholeDays()
        {
            var filter = new FilterGroup();
            // On or before a day becomes less than the next day, so the whole day is included.
            filter.Conditions.Add(Date(DateConditionOperator.OnOrBefore, "2024-01-04"));
            // A single day becomes a half-open range up to the next day, which here crosses the
            // end of a month.
            filter.Conditions.Add(Date(DateConditionOperator.On, "2024-02-29"));
            // Last 3 days runs from two days before today up to tomorrow, so today counts as one
            // of the three.
            filter.Conditions.Add(Date(DateConditionOperator.LastXDays, "3"));
            filter.Conditions.Add(Date(DateConditionOperator.ThisMonth, null));

            // month is the first day of the current month: today minus (day - 1) days.
            DateTime today = DateTime.Today, month = today.AddDays(1 - today.Day);
            // Dates are written as yyyyMMdd Unicode literals.
            Assert.Equal(string.Format(" (T.Time<N'20240105' AND (T.Time>=N'20240229' AND T.Time<N'20240301') AND (T.Time>=N'{0:yyyyMMdd}' AND T.Time<N'{1:yyyyMMdd}')"
                + " AND (T.Time>=N'{2:yyyyMMdd}' AND T.Time<N'{3:yyyyMMdd}'))", today.AddDays(-2), today.AddDays(1), month, month.AddMonths(1)), Sql(filter));
        }

        [Fact]
        public void GroupsNestWithTheirOwnOperator()
        {
            var filter = new FilterGroup();
            filter.Conditions.Add(new IntFilterCondition(new IntFilterItem(1, "Count")) { Operator = IntConditionOperator.GreaterOrEqual, Value = 2 });
            var or = new FilterGroup(SqlLogicalOperator.Or);
            // A string condition with no operator set becomes LIKE N'%a%', and the list condition
            // with one value becomes IN (7).
            or.Conditions.Add(new StringFilterCondition(new StringFilterItem(2, "Name")) { Value = "a" });
            or.Conditions.Add(new ListFilterCondition(new ListFilterItem(4, "Types")) { Value = new List<int> { 7 } });
            filter.Groups.Add(or);
            // An empty nested group adds nothing to the SQL.
            filter.Groups.Add(new FilterGroup(SqlLogicalOperator.Or));

            // The nested group is parenthesised inside the outer one, with its conditions joined
            // by OR.
            Assert.Equal(" (T.Count>=2 AND (T.Name LIKE N'%a%' OR T.TypeId IN (7)))", Sql(filter));
        }
    }
}
