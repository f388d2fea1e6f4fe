/*
 * End-to-end tests of exports from the console site. Each test drives the export dialog's OK
 * button through a logged-in ConsoleClient and checks the file, mail or schedule that results. The
 * constructor imports one match file and one log file the first time any instance runs, and keeps
 * the EXPORT-1 tree node in a static field for later instances. Download posts the click as a full
 * postback and returns the file, while Ajax sends the same click asynchronously for the mail and
 * schedule cases. ReadMail picks the newest mail file for a recipient, and RunScheduledExport runs
 * the newest export job as the service would.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using EvneNo.Server.Data;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Services.Processing;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Xunit;

namespace EvneNo.Tests.Console
{
    /// <summary>
    /// Shares the ConsoleSite fixture with the other classes of the Console collection, so xUnit
    /// does not run them in parallel against the same site.
    /// </summary>
    [Collection("Console")]
    public class ExportTests
    {
        /// <summary>
        /// A processor that never asks a job to stop, passed to the job that RunScheduledExport
        /// processes.
        /// </summary>
        private class Running : IServiceProcessor
        {
            public bool IsStop
            {
                get { return false; }
            }
        }

        /// <summary>
        /// Id of the report row that AddReport inserts. It also serves as its column set's id and
        /// is the first Data item of the report export.
        /// </summary>
        private const string ReportId = "8f8e5d1c-0b7a-4c1e-9d4a-3e2f1a0b9c01";

        /// <summary>
        /// Static so the import happens once per run, because xUnit creates a new instance for each
        /// test.
        /// </summary>
        private static string endpointNode;

        private readonly ConsoleSite site;
        private readonly ConsoleClient client;

        public ExportTests(ConsoleSite site)
        {
            this.site = site;
            client = site.NewClient().Login("admin", "admin");
            // Only the first instance imports; the null-coalescing keeps the stored node for every
            // later one.
            endpointNode = endpointNode ?? Import(site.Data);
        }

        /// <summary>
        /// The export dialog's Export button: the grid's export request (WebExportParams) and the dialog's fields.
        /// </summary>
        private byte[] Download(object request, out string fileName, params string[] fields)
        {
            // The request is serialized twice: first into the data string, then together with
            // schedule false into extraParams, which is the form the dialog's click posts. Extra
            // fields, such as mail settings, follow as name/value pairs.
            return client.Download("Default.aspx", out fileName, new[] { "__EVENTTARGET", "export$okButton", "__EVENTARGUMENT", "Click",
                "extraParams", JsonConvert.SerializeObject(new { data = JsonConvert.SerializeObject(request), schedule = false }) }.Concat(fields).ToArray());
        }

        [Fact]
        public void MatchGridExportsToCsv()
        {
            string fileName;
            // ColumnsOrder 5, 1, 6 and a descending sort on Count give EXPORT-1's three matches as
            // match, endpoint and count, ordered by counts 3, 2, 1.
            var csv = Encoding.UTF8.GetString(Download(new { ExportId = "matchDataControl_grid", Format = "CSV", Range = "All", Data = new[] { endpointNode },
                ColumnsOrder = new[] { 5, 1, 6 }, Sort = new { Field = "Count", Direction = "DESC" } }, out fileName));

            Assert.Equal("MatchData.csv", fileName);
            // Splitting on either line ending and dropping empty entries leaves only the data
            // rows, with every value quoted.
            Assert.Equal(new[] { "\"123-45-6789\",\"EXPORT-1\",\"3\"", "\"987-65-4321\",\"EXPORT-1\",\"2\"", "\"4111111111111111\",\"EXPORT-1\",\"1\"" },
                csv.Split(new[] { "\r\n", "\n" }, StringSplitOptions.RemoveEmptyEntries));
        }

        [Fact]
        public void LogGridExportsToPdf()
        {
            string fileName;
            // Offset 1 and PageSize 1 with the Visible range export just the second log row.
            var pdf = new iTextSharp.text.pdf.PdfReader(Download(new { ExportId = "logDataControl_grid", Format = "PDF", Range = "Visible", Offset = 1, PageSize = 1,
                Data = new[] { "0" }, ColumnsOrder = new[] { 4, 0, 1 } }, out fileName));

            Assert.Equal("LogData.pdf", fileName);
            Assert.Equal(1, pdf.NumberOfPages);
            Assert.Equal(5 + 3 + 3, TextCount(pdf, 1)); // the second row's three columns
            Assert.Equal("Log Data Export", pdf.Info["Title"]);
        }

        [Fact]
        public void ReportExportsChartAndGridToPdf()
        {
            AddReport();
            string fileName;
            // Data carries the report id and two "True" flags. With these, the PDF holds the chart
            // page and then the grid page.
            var pdf = new iTextSharp.text.pdf.PdfReader(Download(new { ExportId = "reportsControl_grid", Format = "PDF", Range = "All",
                Data = new[] { ReportId, "True", "True" }, ColumnsOrder = new[] { 1, 0 } }, out fileName));

            Assert.Equal("Report.pdf", fileName);
            Assert.Equal(2, pdf.NumberOfPages); // the chart, then the grid of one endpoint's row
            // The chart page holds only the five header and footer texts. The grid page adds 2 + 2
            // texts for the report's two columns over a single endpoint row.
            Assert.Equal(new[] { 5, 5 + 2 + 2 }, new[] { TextCount(pdf, 1), TextCount(pdf, 2) });
            Assert.Equal("Matches by type", pdf.Info["Title"]);
        }

        [Fact]
        public void ExportIsSentByEmail()
        {
            // Sent asynchronously with schedule false and the email field set switched on, so the
            // export goes by mail to the recipients field along with the body text.
            var answer = Ajax(new { ExportId = "logDataControl_grid", Format = "CSV", Range = "All", Data = new[] { "0" }, ColumnsOrder = new[] { 3, 4 } }, false,
                "export$emailFieldSet", "true", "export$recipientsTextField", "boss@example.com", "export$bodyTextArea", "The logs.");
            // The server's errorMessage becomes the assertion message when success is false.
            Assert.True((bool)answer["success"], (string)answer["errorMessage"]);

            var mail = ReadMail(site.Folder, "boss@example.com");
            Assert.Contains("Subject: Log Data Export", mail);
            Assert.Contains("LogData.csv", mail);
        }

        [Fact]
        public void ScheduledExportIsMailedWhenTheServiceRunsIt()
        {
            // Shows the schedule dialog with clear set before the schedule fields are posted.
            Assert.True((bool)client.Ajax("Default.aspx", "exportSchedule$dialog", "BeforeShow", new { clear = true })["success"]);
            // Posts a monthly schedule on the first and last day of two months, from a start date
            // and time. Every field name carries the dialog's control path.
            var schedule = client.Ajax("Default.aspx", "exportSchedule$okButton", "Click", null,
                "exportSchedule$schedule$onceRadio", "false", "exportSchedule$schedule$monthlyRadio", "true",
                "exportSchedule$schedule$daysTriggerField", "1,Last", "exportSchedule$schedule$monthsTriggerField", "Jan,Jul",
                "exportSchedule$schedule$startDateField", "2024-01-01", "exportSchedule$schedule$startTimeField", "02:00");
            Assert.True((bool)schedule["success"], (string)schedule["errorMessage"]);
            // The server answers a readable summary of the schedule in extraParamsResponse.Info.
            Assert.Equal("Monthly on day(s) 1,Last of Jan,Jul, from 01/01/2024 02:00", (string)schedule["extraParamsResponse"]["Info"]);

            // With schedule true, the same export click is stored as a scheduled job instead of
            // being answered at once. ColumnsOrder asks for columns 0 to 9.
            var answer = Ajax(new { ExportId = "matchDataControl_grid", Format = "PDF", Range = "All", Data = new[] { "0" }, ColumnsOrder = Enumerable.Range(0, 10) }, true,
                "export$emailFieldSet", "true", "export$recipientsTextField", "audit@example.com");
            Assert.Equal("1", (string)answer["extraParamsResponse"]["Schedule"]);

            // RunScheduledExport stores the processed schedule's text under "result", and the
            // value Run answers must equal the summary shown when the schedule was saved.
            Assert.Equal((string)schedule["extraParamsResponse"]["Info"], site.Data.Run(RunScheduledExport));
            var mail = ReadMail(site.Folder, "audit@example.com");
            Assert.Contains("MatchData.pdf", mail);
        }

        [Fact]
        public void ChartExportPageAnswersTheImageItIsSent()
        {
            string fileName;
            using (var image = new System.Drawing.Bitmap(new MemoryStream(client.Download("flash/charts/export.aspx", out fileName,
                "width", "3", "height", "2", "r0", "ff0000:2,0000ff", "r1", "00ff00:3"))))
            {
                Assert.Equal("chart.png", fileName);
                // The row fields give color runs. "ff0000:2,0000ff" paints two red pixels and then
                // one blue, and "00ff00:3" paints green. Alpha is masked off before comparing.
                Assert.Equal(new[] { 0xff0000, 0xff0000, 0x0000ff, 0x00ff00 },
                    new[] { image.GetPixel(0, 0), image.GetPixel(1, 0), image.GetPixel(2, 0), image.GetPixel(2, 1) }.Select(c => c.ToArgb() & 0xffffff));
            }
        }

        /// <summary>
        /// The texts a page shows (its text-showing operators): the header's and footer's five, then the table's cells.
        /// </summary>
        private static int TextCount(iTextSharp.text.pdf.PdfReader pdf, int page)
        {
            // Decodes the page's content stream as ASCII and counts the Tj and TJ operators as
            // whole words.
            return System.Text.RegularExpressions.Regex.Matches(Encoding.ASCII.GetString(pdf.GetPageContent(page)), @"\bT[jJ]\b").Count;
        }

        private JObject Ajax(object request, bool schedule, params string[] fields)
        {
            // Like Download, but sends the request and the schedule flag as the ajax extra params
            // and answers the server's JSON reply.
            return client.Ajax("Default.aspx", "export$okButton", "Click", new { data = JsonConvert.SerializeObject(request), schedule }, fields);
        }

        private static string ReadMail(string siteFolder, string recipient)
        {
            // Orders the files by write time and takes the last one addressed to the recipient, so
            // an older mail to the same address is not matched. Last throws when there is none.
            return new DirectoryInfo(Path.Combine(siteFolder, "Mail")).GetFiles().OrderBy(file => file.LastWriteTimeUtc)
                .Select(file => File.ReadAllText(file.FullName)).Last(mail => mail.Contains("To: " + recipient));
        }

        /// <summary>
        /// A report of matches by type (pie chart) over a grid of matches by endpoint, with the widths of its PDF columns.
        /// </summary>
        private void AddReport()
        {
            // Braces are doubled because the text goes through string.Format with the report id as
            // {0}. The one id serves the column set, both columns' set and the report.
            site.Data.Execute(@"INSERT INTO ReportsColumnSets (Id) VALUES ('{0}');
INSERT INTO ReportsColumns (SetId, Title, Field, Align, ExportConfig) SELECT Id, 'Endpoint', 'Endpoint', 1, '""PDF"": {{""Width"": 30}}' FROM ReportsColumnSets WHERE Id = '{0}'
  UNION ALL SELECT Id, 'Matches', 'Matches', 0, NULL FROM ReportsColumnSets WHERE Id = '{0}';
INSERT INTO Reports (Id, Title, Style, Sql, Flags, DataSql, ColumnSetId) VALUES ('{0}', 'Matches by type', 2,
  'SELECT t.Name, COUNT(*) FROM MatchData m JOIN MatchTypes t ON t.Id = m.MatchTypeId GROUP BY t.Name', 3,
  'SELECT e.Name AS Endpoint, COUNT(*) AS Matches FROM MatchData m JOIN Endpoints e ON e.Id = m.EndpointId GROUP BY e.Name', '{0}')", ReportId);
        }

        /// <summary>
        /// What the server service does for the export job of a schedule when its time comes.
        /// </summary>
        private static void RunScheduledExport()
        {
            // Takes the job of type 8 with the highest id, joined to its schedule.
            using (var db = new DataHelper())
            using (var reader = new RowReader(new EvneNo.Server.Data.SqlBuilder.SqlSimpleClause("SELECT j.Definition, s.Definition FROM ServiceJobs j JOIN ServiceSchedules s ON s.ServiceJobId = j.Id WHERE j.Type = 8 ORDER BY j.Id DESC"), db))
            {
                Assert.True(reader.Read());
                // Turns the job definition's bytes back into an export-report job and processes it
                // with a processor that never stops.
                MultipleJobItem.CreateJob(JobTypes.ExportReport, reader.GetBytes(0)).Process(new Running());
                // Hands the schedule's text back through app domain data under "result".
                AppDomain.CurrentDomain.SetData("result", ServiceSchedule.FromXmlString(reader.GetString(1)).ToString());
            }
        }

        /// <summary>
        /// Uploads and imports a match file of endpoint EXPORT-1 (3 matches) and a log file of EXPORT-2 (3 lines), once a run
        /// (the site's database is made afresh for each); answers the tree node of EXPORT-1.
        /// </summary>
        private static string Import(UploadedData data)
        {
            // The script builds a match file for EXPORT-1 with two locations and three matches.
            // The trailing arguments give EXPORT-2's log file as three comma-separated lines.
            data.Import(@"
CREATE TABLE dataver (Version integer); INSERT INTO dataver VALUES (5);
CREATE TABLE searchdetails (name text, value text); INSERT INTO searchdetails VALUES ('searchusername', 'carol'), ('searchstart', '2024-03-01 09:00:00');
CREATE TABLE endpoints (endpointid integer, endpointname text, ipaddress text, macaddress text, version text, platform text);
INSERT INTO endpoints VALUES (1, 'EXPORT-1', '10.0.0.1', NULL, '5.0', 'Windows');
CREATE TABLE locations (locationid integer, endpointid integer, location text, createdate integer, modifydate integer, accessdate integer,
  filesize integer, fileowner text, fileattributes integer, internaltype integer, filetype text, locationdistinctid text);
INSERT INTO locations VALUES (1, 1, 'C:\a.txt', NULL, NULL, NULL, 1, 'carol', NULL, 9, 'Text', 'XL1'), (2, 1, 'C:\b.doc', NULL, NULL, NULL, 1, NULL, NULL, 9, 'Word', 'XL2');
CREATE TABLE matches (matchid integer, locationid integer, match text, identitytype integer, instances integer, matchdistinctid text);
INSERT INTO matches VALUES (1, 1, '123-45-6789', 1, 3, 'XM1'), (2, 1, '4111111111111111', 2, 1, 'XM2'), (3, 2, '987-65-4321', 1, 2, 'XM3');
CREATE TABLE actions (locationdistinctid text, matchdistinctid text, actiontime text, actiontype integer);", null, "dave", "EXPORT-2", 1 | 4,
                "2024-01-02 10:00:00,Error,disk full\r\n2024-01-02 10:01:00,Info,started\r\n2024-01-02 10:02:00,Error,quota exceeded\r\n");
            // Answers the first tree node found for EXPORT-1, which the match export uses as its
            // Data.
            return data.Nodes("EXPORT-1")[0];
        }
    }
}
