/*
 * Drives the server service's job processing against the test database. A Processor subclass
 * either ticks the timer or queues and starts one job type, and then waits for the job queue to
 * drain. Other tests host the real service, either through ServiceBase.Run or as a separate mono
 * process with a rewritten configuration file, and send it custom commands through
 * ServiceController. Each test names its rows with its own short tag, so they can be found and
 * told apart. It then checks the rows, uploads or mailed .eml files the jobs leave behind.
 */
using System;
using System.Configuration;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Runtime.Serialization;
using System.ServiceProcess;
using System.Text;
using System.Threading;
using System.Xml.Linq;
using EvneNo.Config;
using EvneNo.Scheduling;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Export;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.ServerService;
using EvneNo.Services.Processing;
using EvneNo.Services.Processing.LogDataImport;
using Microsoft.Practices.EnterpriseLibrary.Common.Configuration;
using Microsoft.Practices.EnterpriseLibrary.Data;
using Xunit;

namespace EvneNo.Tests.ServerService
{
    // The service's jobs take every queued row and upload of their kind: they run alone.
    [CollectionDefinition("Server service", DisableParallelization = true)]
    public class ServerServiceCollection
    {
    }

    /// <summary>
    /// Each instance owns one Processor, stopped and disposed after its test. Db and Scalar reach
    /// the database directly, outside the service.
    /// </summary>
    [Collection("Server service")]
    public class ServerServiceTests : IDisposable
    {
        // The service's processor, its timer ticked by the test.
        private class Processor : ServerServiceProcessor
        {
            /// <summary>
            /// Runs the timer handler as the service's own timer would, then blocks until the jobs
            /// it started have ended.
            /// </summary>
            public void Tick()
            {
                OnTimer();
                WaitForJobs();
            }

            /// <summary>
            /// Queues the jobs of one type and starts them at once, without waiting for a timer
            /// tick.
            /// </summary>
            public void Run(JobTypes jobType)
            {
                EnqueueJobs(jobType);
                Execute();
                WaitForJobs();
            }

            private void WaitForJobs()
            {
                var watch = Stopwatch.StartNew();
                // The loop ends only when the timer is enabled and no job items remain. If that
                // takes more than a minute, the test fails.
                while (!TimerEnabled || jobItems.Count > 0)
                {
                    Assert.True(watch.ElapsedMilliseconds < 60000, "The jobs did not end.");
                    Thread.Sleep(50);
                }
                Thread.Sleep(100); // the job thread ends
            }
        }

        // A report as the console makes it: it stands for the ExportConfig it fills.
        [DataContract(Name = "ExportConfig", Namespace = "http://www.evneno.com/Services/Console")]
        private class Report : ExportConfig
        {
            /// <summary>
            /// Builds a one-column export whose query yields the single row 'mailed'. The output is
            /// named report, so the mailed attachment is report.csv or report.pdf, which the tests
            /// look for.
            /// </summary>
            public Report(string title, OutputFormat format = OutputFormat.CSV)
            {
                Format = format;
                OutputName = "report";
                Title = title;
                Sql = "SELECT N'mailed' AS [Match]";
                ColumnsOrder.Add(0);
                ColumnsConfig.Add(new ExportColumnConfig("Match", 20));
            }
        }

        /// <summary>
        /// Built from the default database of the test configuration file and shared by every test.
        /// </summary>
        private static readonly Database Db = new DatabaseProviderFactory(new SystemConfigurationSource()).CreateDefault();
        /// <summary>
        /// Eight hex digits of a GUID, added to each name a test inserts, so rows from concurrent
        /// or earlier runs don't match.
        /// </summary>
        private readonly string tag = Guid.NewGuid().ToString("N").Substring(0, 8);
        private readonly Processor service = new Processor();

        public void Dispose()
        {
            service.Stop(10000);
            service.Dispose();
        }

        private static int Scalar(string sql, params object[] args)
        {
            // The arguments are formatted into the SQL text. The first column of the first row
            // comes back as int. Inserts and updates therefore end in RETURNING so that they too
            // yield a value.
            return Convert.ToInt32(Db.ExecuteScalar(Db.GetSqlStringCommand(string.Format(sql, args))));
        }

        private int Endpoint(string name, bool registered = false)
        {
            // Names take the form name-tag. A registered endpoint gets a random RegisteredId from
            // gen_random_uuid().
            return Scalar("INSERT INTO Endpoints (Name, RegisteredId) VALUES ('{0}-{1}', {2}) RETURNING Id", name, tag, registered ? "gen_random_uuid()" : "NULL");
        }

        [Fact]
        public void ControlToolCommandsReachTheHostedService()
        {
            // The service as its Main hosts it, and the commands that 010 sends it.
            var mainService = (ServiceBase)Activator.CreateInstance(typeof(ServerServiceProcessor).Assembly.GetType("EvneNo.ServerService.MainService"), true);
            // ServiceBase.Run blocks until the service stops, so it runs on its own thread while
            // the test sends commands.
            var host = new Thread(() => ServiceBase.Run(mainService));
            host.Start();
            var controller = new ServiceController("EvneNo Server Service");
            int unused = Endpoint("unused");
            // Custom service commands must be 128 or above. Each job type's command is 128 plus
            // its number in ServerServiceCommands.List.
            int prune = 128 + ServerServiceCommands.List.Find(p => p.Second == JobTypes.PruneEndpoints).First;
            // ExecuteCommand throws InvalidOperationException until the hosted service can take
            // commands. It is retried every 100 ms for up to ten seconds.
            for (var watch = Stopwatch.StartNew(); ; Thread.Sleep(100))
            {
                try { controller.ExecuteCommand(prune); break; }
                catch (InvalidOperationException) { Assert.True(watch.ElapsedMilliseconds < 10000, "The service did not start."); }
            }

            // The prune job has run once the unreferenced endpoint made for this test is gone.
            for (var watch = Stopwatch.StartNew(); Scalar("SELECT count(*) FROM Endpoints WHERE Id = {0}", unused) > 0; Thread.Sleep(100))
                Assert.True(watch.ElapsedMilliseconds < 30000, "The queued job did not run.");
            // Pause, Continue and Stop are sent in turn. The host thread must then end within 30
            // seconds.
            controller.Pause();
            controller.Continue();
            controller.Stop();
            Assert.True(host.Join(30000));
        }

        [Fact]
        public void EveryJobTypeHasAJobItemToQueue()
        {
            // JobTypes.None alone may lack a job item. Every other value must give one.
            foreach (JobTypes type in Enum.GetValues(typeof(JobTypes)))
                Assert.True(type == JobTypes.None || service.CreateJobItem(type) != null, type.ToString());
        }

        [Fact]
        public void DueScheduleRunsOnceRecordsLastRunAndMailsTheReport()
        {
            // The service drops its mail in this directory as .eml files. Mails from this test are
            // picked out by the tag in their text.
            var mail = Directory.CreateDirectory("/tmp/evneno-tests-mail").FullName;
            // Started an hour ago with a daily interval, the schedule is due at once.
            var schedule = new ServiceSchedule { StartBoundary = DateTime.Now.AddHours(-1), ScheduleByDay = new ScheduleByDay { DaysInterval = 1 } };
            int id = ServicesHelper.Schedule(new ExportReportContract(new Report("Report " + tag)) { MailRecipients = "boss@example.com", MailBody = "Weekly" }, schedule);
            Func<string[]> mails = () => Directory.GetFiles(mail, "*.eml").Where(f => File.ReadAllText(f).Contains(tag)).ToArray();

            // Ticks at most five times, until the schedule's LastRun is recorded. The extra tick
            // afterwards would produce a second mail if a recorded run were sent again.
            for (int i = 0; i < 5 && Scalar("SELECT count(*) FROM ServiceSchedules WHERE Id = {0} AND LastRun IS NOT NULL", id) == 0; i++)
                service.Tick(); // one due schedule a tick
            service.Tick();

            Assert.Equal(1, mails().Length);
            Assert.Contains("report.csv", File.ReadAllText(mails()[0]));
            // The scheduled export is tied to exactly one ServiceJobs row through ServiceJobId.
            Assert.Equal(1, Scalar("SELECT count(*) FROM ServiceJobs j JOIN ServiceSchedules s ON s.ServiceJobId = j.Id WHERE s.Id = {0}", id));
        }

        [Fact]
        public void ImportJobImportsTheUploadsInTheServiceFolder()
        {
            // Registers an upload for a new endpoint named by the tag. Its data is UTF-32 with a
            // byte order mark and one comma-separated log line.
            var info = new LogDataInfo { User = "bob", Endpoint = "import-" + tag, Flags = 1, Format = LogDataFileFormat.Comma };
            var config = new ImportUpload { Id = UploadProcessor.RegisterLogDataFile(false, info, null) };
            var data = Encoding.UTF32.GetPreamble().Concat(Encoding.UTF32.GetBytes("2024-01-02 10:00:00,Error,disk full\r\n")).ToArray();
            // UploadFile must leave the upload Uploaded before the import job runs.
            Assert.Equal(UploadState.Uploaded, UploadProcessor.UploadFile(config, data, 0, null, true).State);

            service.Run(JobTypes.Importing);

            // After the import the upload is Imported, and the line's message is stored against
            // the endpoint named in the upload info.
            Assert.Equal(UploadState.Imported, UploadProcessor.GetUploadInfo(config).State);
            Assert.Equal(1, Scalar("SELECT count(*) FROM LogData d JOIN Endpoints e ON e.Id = d.EndpointId WHERE e.Name = 'import-{0}' AND d.Message = 'disk full'", tag));
        }

        // An upload written where the service looks for it: "Uploads" beside the service by default.
        private class ImportUpload : IUploadConfig
        {
            public Guid Id { get; set; }

            public string FilePath
            {
                // The Uploads folder is created on each read if it is absent, and the file is
                // named by the upload's Id.
                get { return Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetDirectoryName(typeof(ServerServiceProcessor).Assembly.Location), "Uploads")).FullName, Id.ToString()); }
            }
        }

        // The service's program, run as its Main hosts it, with its own configuration file pointed at the tests' database,
        // keys, control port, directory and mail folder, its timer ticking every second.
        private static Process StartServiceProgram(string folder)
        {
            // Walks up from the test base directory to the folder that holds run.sh. The service's
            // Debug build output is copied from there.
            string root = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(root, "run.sh")))
                root = Path.GetDirectoryName(root);
            foreach (var file in Directory.GetFiles(Path.Combine(root, "007_EvneNoServerService", "bin", "Debug")))
                File.Copy(file, Path.Combine(folder, Path.GetFileName(file)));

            var configFile = Path.Combine(folder, "EvneNo.ServerService.exe.config");
            var config = XDocument.Load(configFile);
            // The tests' own configuration file is read as XML so its adConfiguration section can
            // replace the service's.
            var tests = XElement.Parse(File.ReadAllText(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile));
            // The service's single connection string gets the tests' one; Single fails if the file
            // has more or fewer. Any appSettings key the tests also define takes the tests' value.
            config.Descendants("connectionStrings").Elements("add").Single().SetAttributeValue("connectionString", ConfigurationManager.ConnectionStrings["EvneNo"].ConnectionString);
            foreach (var setting in config.Root.Element("appSettings").Elements("add").Where(e => ConfigurationManager.AppSettings[(string)e.Attribute("key")] != null))
                setting.SetAttributeValue("value", ConfigurationManager.AppSettings[(string)setting.Attribute("key")]);
            foreach (var setting in config.Descendants("setting").Where(e => (string)e.Attribute("name") == "TimerInterval" || (string)e.Attribute("name") == "SchedulesRefresh"))
                setting.Element("value").Value = "1";
            config.Root.Element("adConfiguration").ReplaceWith(tests.Element("adConfiguration"));
            // Mail is dropped in the same folder the tests read .eml files from.
            config.Descendants("specifiedPickupDirectory").Single().SetAttributeValue("pickupDirectoryLocation", Directory.CreateDirectory("/tmp/evneno-tests-mail").FullName);
            config.Save(configFile);

            // The copied program runs under mono from its folder, so it loads the rewritten
            // configuration.
            return Process.Start(new ProcessStartInfo("mono", "EvneNo.ServerService.exe") { WorkingDirectory = folder, UseShellExecute = false });
        }

        [Fact]
        public void HostedServiceSyncsTheLdapTagsThenMailsAScheduledPdfExport()
        {
            // Each run gets its own LDAP directory: an mdb database in a tag-named temp folder,
            // and a tree with one device entry, PC-tag.
            var folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "evneno-slapd-" + tag));
            Directory.CreateDirectory(Path.Combine(folder.FullName, "db"));
            var conf = Path.Combine(folder.FullName, "slapd.conf");
            File.WriteAllText(conf, "include /etc/ldap/schema/core.schema\ninclude /etc/ldap/schema/cosine.schema\nmodulepath /usr/lib/ldap\nmoduleload back_mdb\n"
                + "database mdb\nsuffix \"dc=evneno,dc=test\"\nrootdn \"cn=admin,dc=evneno,dc=test\"\nrootpw secret\ndirectory " + folder.FullName + "/db\n");
            var ldif = Path.Combine(folder.FullName, "tree.ldif");
            File.WriteAllText(ldif, string.Format("dn: dc=evneno,dc=test\nobjectClass: domain\ndc: evneno\n\ndn: ou=Computers,dc=evneno,dc=test\nobjectClass: organizationalUnit\nou: Computers\n\n"
                + "dn: cn=PC-{0},ou=Computers,dc=evneno,dc=test\nobjectClass: device\ncn: PC-{0}\n", tag));
            // slapadd loads the tree into the database before slapd serves it.
            using (var add = Process.Start(new ProcessStartInfo("/usr/sbin/slapadd", "-f " + conf + " -l " + ldif) { UseShellExecute = false }))
                add.WaitForExit();

            // The LDAP server must listen on the port of the configured AD path, which is read
            // after a refresh.
            ADConfiguration.Handler.Refresh();
            var port = new Uri(ADConfiguration.Current.Path).Port;
            var slapd = Process.Start(new ProcessStartInfo("/usr/sbin/slapd", "-d 0 -f " + conf + " -h ldap://127.0.0.1:" + port + "/") { UseShellExecute = false, RedirectStandardError = true });
            var program = StartServiceProgram(Directory.CreateDirectory(Path.Combine(folder.FullName, "service")).FullName);
            try
            {
                // PC-tag is in the directory and LAPTOP-tag isn't. The tag starts with the laptop
                // as its only member, so the sync has to both add and remove.
                int listed = Endpoint("PC"), other = Endpoint("LAPTOP");
                int tagId = Scalar("INSERT INTO Tags (Name, Type, Query) VALUES ('ldap-{0}', {1}, '(objectClass=device)') RETURNING Id", tag, (int)Server.Data.Tags.TagType.Ldap);
                Scalar("INSERT INTO TagsEndpoints (TagId, EndpointId) VALUES ({0}, {1}) RETURNING TagId", tagId, other);

                var controller = new ServiceController("EvneNo Server Service");
                int ldap = 128 + ServerServiceCommands.List.Find(p => p.Second == JobTypes.LdapTags).First;
                for (var watch = Stopwatch.StartNew(); ; Thread.Sleep(100))
                {
                    try { controller.ExecuteCommand(ldap); break; }
                    catch (InvalidOperationException) { Assert.True(watch.ElapsedMilliseconds < 30000, "The service did not start."); }
                }
                // Waits until no member but the listed PC remains, then checks that the PC is a
                // member.
                for (var watch = Stopwatch.StartNew(); Scalar("SELECT count(*) FROM TagsEndpoints WHERE TagId = {0} AND EndpointId <> {1}", tagId, listed) > 0; Thread.Sleep(100))
                    Assert.True(watch.ElapsedMilliseconds < 30000, "The LDAP tags job did not run.");
                Assert.Equal(listed, Scalar("SELECT EndpointId FROM TagsEndpoints WHERE TagId = {0}", tagId));

                // A PDF report scheduled while the program runs must be mailed within 30 seconds.
                var schedule = new ServiceSchedule { StartBoundary = DateTime.Now.AddHours(-1), ScheduleByDay = new ScheduleByDay { DaysInterval = 1 } };
                ServicesHelper.Schedule(new ExportReportContract(new Report("Report " + tag, OutputFormat.PDF)) { MailRecipients = "boss@example.com", MailBody = "Daily" }, schedule);
                for (var watch = Stopwatch.StartNew(); !Directory.GetFiles("/tmp/evneno-tests-mail", "*.eml").Any(f => File.ReadAllText(f).Contains(tag) && File.ReadAllText(f).Contains("report.pdf")); Thread.Sleep(100))
                    Assert.True(watch.ElapsedMilliseconds < 30000, "The scheduled export was not mailed.");
                // Stop must end the program. The finally block kills the program if it is still
                // running, always stops slapd and deletes the folder.
                controller.Stop();
                Assert.True(program.WaitForExit(30000));
            }
            finally
            {
                if (!program.HasExited)
                    program.Kill();
                slapd.Kill();
                slapd.WaitForExit();
                folder.Delete(true);
            }
        }

        [Fact]
        public void EndpointStateUpdateKeepsHasPoliciesOnlyWhereAPolicyApplies()
        {
            // Both endpoints are registered and set to State 1. Only the first gets a policy,
            // through an association of Type 0 to its Id.
            int with = Endpoint("policy", true), without = Endpoint("nopolicy", true);
            Scalar("UPDATE Endpoints SET State = 1 WHERE Id IN ({0}, {1}) RETURNING 0", with, without);
            Scalar("WITH p AS (INSERT INTO Policies (Name) VALUES ('p-{1}') RETURNING Id) INSERT INTO PolicyAssociations (PolicyId, ElementId, Type) SELECT Id, {0}, 0 FROM p RETURNING 0", with, tag);

            service.Run(JobTypes.EndpointLifespan);

            // After EndpointLifespan, the endpoint with a policy holds State 2 and the other holds
            // 0.
            Assert.Equal(2, Scalar("SELECT State FROM Endpoints WHERE Id = {0}", with));
            Assert.Equal(0, Scalar("SELECT State FROM Endpoints WHERE Id = {0}", without));
        }

        [Fact]
        public void RemappingMovesTheLocationsOfTheMappedEndpoint()
        {
            int source = Endpoint("source"), target = Endpoint("target");
            // A location on the source endpoint, whose name, source-tag, is mapped to the target
            // endpoint.
            int location = Scalar("INSERT INTO MatchLocations (EndpointId, SourceEndpointId, Location, LocationType) VALUES ({0}, {0}, 'C:\\a.txt', 134217728) RETURNING Id", source);
            int mapping = Scalar("INSERT INTO EndpointsMappings (EndpointName, EndpointId) VALUES ('source-{0}', {1}) RETURNING Id", tag, target);

            service.Run(JobTypes.MappingRefresh);

            // Remapping moves the location to the target and adds the 1073741824 flag to its type.
            // The mapping's Remap then reads 0.
            Assert.Equal(target, Scalar("SELECT EndpointId FROM MatchLocations WHERE Id = {0} AND LocationType = 134217728 | 1073741824", location));
            Assert.Equal(0, Scalar("SELECT Remap FROM EndpointsMappings WHERE Id = {0}", mapping));
        }

        [Fact]
        public void PruneRemovesTheEndpointsThatNothingRefersTo()
        {
            // The registered endpoint and the one with log data are kept. Only the endpoint with
            // neither is removed.
            int unused = Endpoint("unused"), registered = Endpoint("registered", true), reported = Endpoint("reported");
            Scalar("INSERT INTO LogData (EndpointId, Message) VALUES ({0}, 'm') RETURNING Id", reported);

            service.Run(JobTypes.PruneEndpoints);

            Assert.Equal(2, Scalar("SELECT count(*) FROM Endpoints WHERE Id IN ({0}, {1}, {2})", unused, registered, reported));
            Assert.Equal(0, Scalar("SELECT count(*) FROM Endpoints WHERE Id = {0}", unused));
        }

        [Fact]
        public void QueuedPurgeRunsOnTheNextTickAndLeavesTheOtherRows()
        {
            int purged = Endpoint("purged"), kept = Endpoint("kept");
            // One user and one Error log row for each of the two endpoints.
            Scalar("WITH u AS (INSERT INTO Users (Name) VALUES ('u-{2}') RETURNING Id) INSERT INTO LogData (EndpointId, UserId, LogTypeId, Message)"
                + " SELECT e.Id, u.Id, t.Id, 'm' FROM u, (VALUES ({0}), ({1})) e (Id), LogTypes t WHERE t.Name = 'Error' RETURNING 0", purged, kept, tag);
            // The purge filter matches only the purged endpoint's name. Enqueue reports whether
            // the job was queued.
            Assert.True(ServicesHelper.Enqueue(new PurgeDataContract("LogData", string.Format("[Endpoints].[Name] = N'purged-{0}'", tag), false)));

            service.Tick();

            Assert.Equal(0, Scalar("SELECT count(*) FROM LogData WHERE EndpointId = {0}", purged));
            Assert.Equal(1, Scalar("SELECT count(*) FROM LogData WHERE EndpointId = {0}", kept));
            // The queued purge job's row is gone once it has run.
            Assert.Equal(0, Scalar("SELECT count(*) FROM ServiceJobs WHERE Type = {0} AND Info = 'LogData'", (int)JobTypes.DataPurging));
        }

        [Fact]
        public void RemoveEndpointsJobRemovesTheEndpointsWithTheirData()
        {
            int removed = Endpoint("removed"), kept = Endpoint("kept");
            // The removed endpoint has log data and a match location. The kept one has log data
            // only, which must survive.
            Scalar("INSERT INTO LogData (EndpointId, Message) VALUES ({0}, 'm'), ({1}, 'm') RETURNING 0", removed, kept);
            Scalar("INSERT INTO MatchLocations (EndpointId, SourceEndpointId) VALUES ({0}, {0}) RETURNING 0", removed);
            Assert.True(ServicesHelper.Enqueue(new RemoveEndpointsContract(new[] { new IntStringPair(removed, "removed-" + tag) })));

            service.Run(JobTypes.RemoveEndpoints);

            Assert.Equal(0, Scalar("SELECT count(*) FROM Endpoints WHERE Id = {0}", removed));
            // The removed endpoint's log rows and match locations go with it.
            Assert.Equal(0, Scalar("SELECT (SELECT count(*) FROM LogData WHERE EndpointId = {0}) + (SELECT count(*) FROM MatchLocations WHERE EndpointId = {0})", removed));
            Assert.Equal(1, Scalar("SELECT count(*) FROM LogData WHERE EndpointId = {0}", kept));
        }
    }
}
