/*
 * Checks how an export request parsed by WebExportParams becomes SQL and column settings through
 * the non-public WebExportConfig type, which is reached by reflection. The constructor builds an
 * HttpContext with an in-process session and stores a filter under the key "logs" in FiltersCache,
 * so that a request naming that filter can find it. Dispose clears the context after each test.
 * Create runs the config's Create method against a log-grid state with all tag permissions, and
 * asserts that it succeeded before the tests read Sql, Format or ColumnsOrder.
 */
using System;
using System.IO;
using System.Web;
using System.Web.SessionState;
using EvneNo.Console.Processing;
using EvneNo.Console.Processing.EndpointsData;
using EvneNo.Console.Processing.Filtering;
using EvneNo.Console.Web;
using EvneNo.Server.Data.Export;
using EvneNo.Server.Data.Security;
using Xunit;

namespace EvneNo.Tests.Console
{
    /// <summary>
    /// The export dialog's request (WebExportParams) turned into the export's configuration (WebExportConfig.Create)
    /// for the log grid, in a session that holds the grid's filter (messages that contain "disk").
    /// </summary>
    public class ExportRulesTests : IDisposable
    {
        public ExportRulesTests()
        {
            HttpContext.Current = new HttpContext(new HttpRequest("", "http://localhost/Console/Default.aspx", ""), new HttpResponse(TextWriter.Null));
            // Attaches an in-process session container to the context, and the filter below is
            // stored while this context is current.
            SessionStateUtility.AddHttpSessionStateToContext(HttpContext.Current, new HttpSessionStateContainer("session", new SessionStateItemCollection(),
                new HttpStaticObjectsCollection(), 20, true, HttpCookieMode.UseCookies, SessionStateMode.InProc, false));
            var filter = new FilterGroup();
            // The filter has column id 7, named Message, with Contains "disk". The Visible and
            // Filtered ranges expect it to appear as LIKE N'%disk%'.
            filter.Conditions.Add(new StringFilterCondition(new StringFilterItem(7, "Message")) { Operator = StringConditionOperator.Contains, Value = "disk" });
            FiltersCache.SetFilter("logs", filter);
        }

        public void Dispose()
        {
            HttpContext.Current = null;
        }

        private static ExportConfig Create(string request)
        {
            // Looks up WebExportConfig by name in the assembly that holds WebExportParams and
            // creates it with nonPublic true, so its constructor need not be public.
            var config = (ExportConfig)Activator.CreateInstance(typeof(WebExportParams).Assembly.GetType("EvneNo.Console.Web.WebExportConfig"), true);
            var state = new LogsGridState(null, new ProfileSettings()) { Permissions = TagPermissions.All };
            // Invokes Create by reflection with the parsed request, the table name and the grid
            // state. A false return fails the test before any property is read.
            Assert.True((bool)config.GetType().GetMethod("Create").Invoke(config, new object[] { WebExportParams.FromJson(request), "LogData", state }));
            return config;
        }

        [Fact]
        public void RangesTakeTheGridsPageAndFilter()
        {
            // Offset 20 and PageSize 10 select rows 21 to 30, so Visible ends with BETWEEN 21 AND
            // 30. All uses neither filter nor paging, and Filtered keeps the filter without
            // paging.
            string all = Create("{Range:'All',Filter:'logs',Offset:20,PageSize:10,Data:['0']}").Sql;
            string visible = Create("{Range:'Visible',Filter:'logs',Offset:20,PageSize:10,Data:['0']}").Sql;
            string filtered = Create("{Range:'Filtered',Filter:'logs',Offset:20,PageSize:10,Data:['0']}").Sql;

            Assert.DoesNotContain("LIKE", all);
            Assert.DoesNotContain("PagingRowNumber", all);
            Assert.Contains("WHERE ([LogData].[Message] LIKE N'%disk%')", visible);
            Assert.EndsWith("BETWEEN 21 AND 30", visible);
            Assert.EndsWith("WHERE ([LogData].[Message] LIKE N'%disk%')", filtered);
        }

        [Fact]
        public void ColumnsFollowTheGridsOrderGroupingAndSort()
        {
            var config = Create("{Format:'PDF',Range:'All',Data:['0'],ColumnsOrder:[4,1],GroupBy:'Endpoint',Sort:{Field:'Timestamp',Direction:'DESC'}}");

            Assert.Equal(OutputFormat.PDF, config.Format);
            Assert.Equal(new[] { 4, 1 }, config.ColumnsOrder);
            // Grouping by Endpoint sorts by endpoint name first, ascending, and then by the
            // requested sort.
            Assert.EndsWith("ORDER BY [Endpoints].[Name] ASC,[LogData].[Timestamp] DESC", config.Sql);
            // When the sort field is the group field itself, only the group's ascending order
            // remains and the requested DESC is dropped.
            Assert.EndsWith("ORDER BY [Endpoints].[Name] ASC", Create("{Range:'All',Data:['0'],GroupBy:'Endpoint',Sort:{Field:'Endpoint',Direction:'DESC'}}").Sql);
        }
    }
}
