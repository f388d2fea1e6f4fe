/*
 * Drives the import path end to end against the default database. Match data and log files are
 * registered, uploaded through UploadProcessor into a temporary upload folder, then Import runs
 * every job that ImportJobItem generates, and the tests query the resulting tables. The match test
 * builds a SQLite file protected by a pass phrase, deflates it, registers it with the pass phrase
 * encrypted by RSA and uploads it in chunks after setting two exclusions. The log test uploads the
 * same rows in four text layouts, with one message on the exclusion list.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Services.Processing;
using EvneNo.Services.Processing.LogDataImport;
using Microsoft.Practices.EnterpriseLibrary.Common.Configuration;
using Microsoft.Practices.EnterpriseLibrary.Data;
using Xunit;

namespace EvneNo.Tests.Import
{
    public class ImportTests
    {
        /// <summary>
        /// Each upload's file is named by its id in one temp folder; the match test checks that
        /// file is gone after import.
        /// </summary>
        private class UploadConfig : IUploadConfig
        {
            public static readonly string Folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "evneno-uploads")).FullName;

            public Guid Id { get; set; }

            public string FilePath
            {
                get { return Path.Combine(Folder, Id.ToString()); }
            }
        }

        /// <summary>
        /// Its IsStop always returns false, so each job runs to its end.
        /// </summary>
        private class Running : IServiceProcessor
        {
            public bool IsStop
            {
                get { return false; }
            }
        }

        private static readonly Database Db = new DatabaseProviderFactory(new SystemConfigurationSource()).CreateDefault();
        /// <summary>
        /// xUnit makes a new instance for each test, so each test gets its own suffix and its
        /// queries find only its own rows.
        /// </summary>
        private readonly string tag = Guid.NewGuid().ToString("N").Substring(0, 8);

        /// <summary>
        /// The SQL goes through string.Format, so any literal brace in it would need doubling; the
        /// scalar is converted to int.
        /// </summary>
        private static int Count(string sql, params object[] args)
        {
            return Convert.ToInt32(Db.ExecuteScalar(Db.GetSqlStringCommand(string.Format(sql, args))));
        }

        private static int TypeId(string name)
        {
            // Maps a match type name to its MainId, the value the SQLite file stores in
            // identitytype.
            return MatchTypeNames.GetInfos().Find(info => info.Name == name).MainId;
        }

        private static void Import()
        {
            // Runs every generated job to completion, one after another.
            foreach (var job in new ImportJobItem(new UploadConfig()).GenerateJobs())
                job.Process(new Running());
        }

        private string MakeMatchFile(string passPhrase)
        {
            // The tag in the file name keeps runs from colliding.
            var path = Path.Combine(UploadConfig.Folder, tag + ".sqlite");
            // The Password in the connection string protects the file with the pass phrase that
            // the upload later sends as its encrypted key.
            using (var connection = new SQLiteConnection("Data Source=" + path + ";Password=" + passPhrase))
            {
                connection.Open();
                var command = connection.CreateCommand();
                // {0} is the tag, {1} a file time for the first location's dates, and {2} and {3}
                // the date of birth and telephone number type ids; the .pst location holds one of
                // each, so its exclusion by path and type removes only the date of birth.
                command.CommandText = string.Format(@"
CREATE TABLE dataver (Version integer); INSERT INTO dataver VALUES (5);
CREATE TABLE searchdetails (name text, value text);
INSERT INTO searchdetails VALUES ('searchusername', 'alice'), ('searchstart', '2024-03-01 09:00:00'), ('totalmatches', '4');
CREATE TABLE endpoints (endpointid integer, endpointname text, ipaddress text, macaddress text, version text, platform text);
INSERT INTO endpoints VALUES (1, 'AGENT-{0}', '192.168.7.10', '00-11-22-33-44-55', '5.0', 'Windows'), (2, 'HOST-{0}', NULL, NULL, NULL, NULL);
CREATE TABLE locations (locationid integer, endpointid integer, location text, createdate integer, modifydate integer, accessdate integer,
  filesize integer, fileowner text, fileattributes integer, internaltype integer, filetype text, locationdistinctid text);
INSERT INTO locations VALUES (1, 1, 'C:\docs\a.txt', {1}, {1}, {1}, 120, 'alice', 32, 9, 'Text', 'L1-{0}'),
  (2, 1, '\\FS-{0}\C$\data\b.txt', NULL, NULL, NULL, 5, NULL, NULL, 9, NULL, 'L2-{0}'),
  (3, 2, 'D:\x.doc', NULL, NULL, NULL, 7, NULL, NULL, 9, 'Word', 'L3-{0}'), (4, 1, 'C:\mail\inbox-{0}.pst', NULL, NULL, NULL, 9, NULL, NULL, 9, NULL, 'L4-{0}');
CREATE TABLE matches (matchid integer, locationid integer, match text, identitytype integer, instances integer, matchdistinctid text);
INSERT INTO matches VALUES (0, 1, 'EXCLUDED-{0}', 1, 1, 'M0'), (1, 1, '123-45-6789', 1, 2, 'M1'), (2, 1, '4111111111111111', 2, 1, 'M2'),
  (3, 2, '4111111111111111', 2, 1, 'M3'), (4, 3, 'virtual', -1, 1, 'M4'), (5, 3, '987-65-4321', 1, 1, 'M5'),
  (6, 4, '1970-01-01', {2}, 1, 'M6'), (7, 4, '555-0100', {3}, 1, 'M7');
CREATE TABLE actions (locationdistinctid text, matchdistinctid text, actiontime text, actiontype integer);
INSERT INTO actions VALUES ('L1-{0}', 'M1', '2024-03-01 10:00:00', 1), ('L2-{0}', 'M3', '2024-03-02 11:00:00', 2),
  ('L3-{0}', 'M5', '2024-03-02 10:25:00', 2);", tag, DateTime.Now.ToFileTimeUtc(), TypeId(MatchTypeNames.DateOfBirth), TypeId(MatchTypeNames.TelephoneNumber));
                command.ExecuteNonQuery();
            }
            return path;
        }

        [Fact]
        public void MatchDataUploadIsCheckedInChunksAndImported()
        {
            // the first match of the upload is excluded, the first of its third file is virtual: both skipped; so is the first of the fourth, by its processed location
            ImportExcludesHandler.UpdateMatchDataExclude(null, "EXCLUDED-" + tag, null, null, null, false, false);
            using (var db = new DataHelper())
                MatchTypeNames.GetRegenerator()(db); // as the console's start does, before its Exclude dialog lists the types
            // Excludes date-of-birth matches at any path ending in the tagged inbox .pst; the type
            // ids it names come from the list regenerated just above.
            ImportExcludesHandler.UpdateMatchDataExclude(null, null, @"*\inbox-" + tag + ".pst", new List<int> { TypeId(MatchTypeNames.DateOfBirth) }, null, true, false);
            const string passPhrase = "the file's pass phrase";
            byte[] data;
            using (var output = new MemoryStream())
            {
                // The deflate stream is disposed before ToArray, which flushes its final block
                // into output.
                using (var deflate = new DeflateStream(output, CompressionMode.Compress))
                {
                    var bytes = File.ReadAllBytes(MakeMatchFile(passPhrase));
                    deflate.Write(bytes, 0, bytes.Length);
                }
                data = output.ToArray();
            }

            // the key as the endpoint sends it: encrypted with the server's public key, in CryptoAPI byte order
            var rsa = new RSACryptoServiceProvider();
            // The provider is loaded from DataHelper.RSAPrivateKey as base64 of UTF-8 XML; the
            // pass phrase is UTF-16 bytes, and false selects PKCS#1 v1.5 padding.
            rsa.FromXmlString(Encoding.UTF8.GetString(Convert.FromBase64String(DataHelper.RSAPrivateKey)));
            var key = rsa.Encrypt(Encoding.Unicode.GetBytes(passPhrase), false);
            Array.Reverse(key);

            var agentGuid = Guid.NewGuid();
            var config = new UploadConfig { Id = UploadProcessor.RegisterMatchDataFile(true, key, agentGuid) };
            var md5 = MD5.Create();
            // The compressed data is split at byte 100 to be sent as two chunks.
            var first = data.Take(100).ToArray();
            var rest = data.Skip(100).ToArray();

            // Each chunk carries its offset, its MD5 and whether it is the last one; the first 100
            // bytes are accepted.
            Assert.Equal(100u, UploadProcessor.UploadFile(config, first, 0, md5.ComputeHash(first), false).BytesWritten);
            // Marked last while its hash covers only the chunk, the rest is refused with
            // DataImportException, because a last chunk's hash is expected over the whole file.
            Assert.Throws<DataImportException>(() => UploadProcessor.UploadFile(config, rest, 100, md5.ComputeHash(rest), true));
            // Offset 99 overlaps the 100 bytes already written, so the chunk is refused:
            // BytesWritten stays 100 and the state Uploading.
            var refused = UploadProcessor.UploadFile(config, rest, 99, md5.ComputeHash(data), true);
            Assert.Equal(100u, refused.BytesWritten);
            Assert.Equal(UploadState.Uploading, refused.State);
            // The rest at the right offset, not marked last, is accepted but the upload stays
            // Uploading until a last chunk arrives.
            Assert.Equal(UploadState.Uploading, UploadProcessor.UploadFile(config, rest, 100, md5.ComputeHash(rest), false).State);
            Assert.Equal(UploadState.Uploaded, UploadProcessor.UploadFile(config, new byte[0], (uint)data.Length, md5.ComputeHash(data), true).State); // an empty last chunk

            Import();

            Assert.Equal(UploadState.Imported, UploadProcessor.GetUploadInfo(config).State);
            // The sending agent is matched by its registration GUID and the name and version from
            // the file.
            Assert.Equal(1, Count("SELECT count(*) FROM Endpoints WHERE RegisteredId = '{0}' AND Name = 'AGENT-{1}' AND ClientVersion = '5.0'", agentGuid, tag));
            // HOST comes from the file's endpoints table, FS from the UNC path of the second
            // location.
            Assert.Equal(2, Count("SELECT count(*) FROM Endpoints WHERE Name IN ('HOST-{0}', 'FS-{0}')", tag));
            // the C$ share of a host is a location on that host
            Assert.Equal(1, Count("SELECT count(*) FROM MatchLocations l JOIN Endpoints e ON e.Id = l.EndpointId WHERE e.Name = 'FS-{0}' AND l.Location = 'C:\\data\\b.txt'", tag));
            // All four locations are stored with their locationdistinctid as Hash; LIKE 'L_-tag'
            // matches L1 to L4.
            Assert.Equal(4, Count("SELECT count(*) FROM MatchLocations WHERE Hash LIKE 'L_-{0}'", tag));
            // Eight matches in the file minus three skipped, the excluded text, the virtual one
            // and the .pst date of birth, leaves five.
            Assert.Equal(5, Count("SELECT count(*) FROM Matches m JOIN MatchLocations l ON l.Id = m.MatchLocationId WHERE l.Hash LIKE 'L_-{0}'", tag));
            Assert.Equal(1, Count("SELECT count(*) FROM Matches m JOIN MatchLocations l ON l.Id = m.MatchLocationId WHERE l.Hash = 'L3-{0}' AND m.Hash = 'M5'", tag));
            Assert.Equal(1, Count("SELECT count(*) FROM Matches m JOIN MatchLocations l ON l.Id = m.MatchLocationId WHERE l.Hash = 'L4-{0}' AND m.Hash = 'M7'", tag));
            // The match text is stored encrypted, and DecryptByPassPhrase with the server pass
            // phrase must give back the original; LastCount takes the instance count, 2.
            Assert.Equal(1, Count("SELECT count(*) FROM Matches m JOIN MatchLocations l ON l.Id = m.MatchLocationId WHERE l.Hash = 'L1-{0}' AND m.Hash = 'M1' AND m.LastCount = 2 AND DecryptByPassPhrase('{1}', m.Match) = '123-45-6789'", tag, DataHelper.SqlServerPassPhrase));
            // Five history rows are expected for the five stored matches, more than the three
            // actions in the file.
            Assert.Equal(5, Count("SELECT count(*) FROM MatchDataHistory h JOIN Matches m ON m.Id = h.MatchId JOIN MatchLocations l ON l.Id = m.MatchLocationId WHERE l.Hash LIKE 'L_-{0}'", tag));
            // The second location's action keeps its type and its time.
            Assert.Equal(1, Count("SELECT count(*) FROM MatchDataHistory h JOIN Matches m ON m.Id = h.MatchId JOIN MatchLocations l ON l.Id = m.MatchLocationId WHERE l.Hash = 'L2-{0}' AND h.ActionType = 2 AND h.ActionTime = '2024-03-02 11:00:00'", tag));
            // the location action of the file before the excluded first match stays on that file
            Assert.Equal(1, Count("SELECT count(*) FROM MatchDataHistory h JOIN Matches m ON m.Id = h.MatchId JOIN MatchLocations l ON l.Id = m.MatchLocationId WHERE l.Hash LIKE 'L_-{0}' AND h.ActionTime = '2024-03-02 10:25:00'", tag));
            // After import the uploaded file is gone from the upload folder.
            Assert.False(File.Exists(config.FilePath));
        }

        [Fact]
        public void LogFilesInEachTextFormatAreImportedWithoutExcludedMessagesAndUnsetTypes()
        {
            // The tag keeps this excluded message apart from other runs' rows.
            Db.ExecuteNonQuery(Db.GetSqlStringCommand(string.Format("INSERT INTO LogDataImportExclude (Message) VALUES ('secret {0}')", tag)));
            var rows = new[] { new[] { "2024-01-02 10:00:00", "Error", "disk full" }, new[] { "2024-01-02 10:01:00", "Info", "started" },
                new[] { "2024-01-02 10:02:00", "Debug", "secret " + tag }, new[] { "2024-01-02 10:03:00", "Debug", "step 1" } };
            var formats = new[] { LogDataFileFormat.Comma, LogDataFileFormat.Tab, LogDataFileFormat.MultiTab, LogDataFileFormat.Fixed };

            foreach (var format in formats)
            {
                // Each layout gets its own endpoint name; Config gives the Fixed layout its
                // widths, 20, 8 and 30, which the lines below are padded to.
                var info = new LogDataInfo { User = "bob", Endpoint = format + "-" + tag, Flags = 1 | 4, Format = format, Config = format == LogDataFileFormat.Fixed ? "20,8,30" : null };
                var config = new UploadConfig { Id = UploadProcessor.RegisterLogDataFile(false, info, null) };
                // The same four rows in each layout: comma, one tab, three tabs, or fixed widths.
                var lines = rows.Select(r => format == LogDataFileFormat.Comma ? string.Join(",", r)
                    : format == LogDataFileFormat.Tab ? string.Join("\t", r)
                    : format == LogDataFileFormat.MultiTab ? string.Join("\t\t\t", r)
                    : r[0].PadRight(20) + r[1].PadRight(8) + r[2].PadRight(30));
                // Written as UTF-32 with its byte order mark and sent as a single last chunk at
                // offset 0 without a hash, which is expected to end Uploaded.
                var data = Encoding.UTF32.GetPreamble().Concat(Encoding.UTF32.GetBytes(string.Join("\r\n", lines) + "\r\n")).ToArray();
                Assert.Equal(UploadState.Uploaded, UploadProcessor.UploadFile(config, data, 0, null, true).State);
            }

            Import();

            // For each layout only the Error and Debug rows remain: Info is not among the types
            // set by Flags, and the secret message is excluded; ORDER BY Timestamp fixes the
            // order.
            foreach (var format in formats)
                Assert.Equal(new[] { "Error:disk full", "Debug:step 1" }, Db.ExecuteDataSet(Db.GetSqlStringCommand(string.Format(
                    "SELECT t.Name || ':' || d.Message FROM LogData d JOIN LogTypes t ON t.Id = d.LogTypeId JOIN Endpoints e ON e.Id = d.EndpointId"
                    + " WHERE e.Name = '{0}-{1}' ORDER BY d.Timestamp", format, tag))).Tables[0].Rows.Cast<System.Data.DataRow>().Select(r => (string)r[0]));
        }
    }
}
