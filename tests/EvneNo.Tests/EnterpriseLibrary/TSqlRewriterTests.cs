/*
 * Feeds T-SQL statements to TSqlRewriter.ToPostgreSql and compares each result with the expected
 * PostgreSQL text. Each InlineData pair is one case, grouped under a comment naming the construct
 * it covers.
 */
using Microsoft.Practices.EnterpriseLibrary.Data;
using Xunit;

namespace EvneNo.Tests.EnterpriseLibrary
{
    public class TSqlRewriterTests
    {
        /// <summary>
        /// Besides the constructs named in the comments: identifiers are lower-cased, a doubled
        /// quote inside an N'' alias is undone, LIKE gets ESCAPE '' so a backslash in a path
        /// pattern stays literal, a DELETE with a join becomes a ctid IN subquery, and SET
        /// DEADLOCK_PRIORITY rewrites to an empty string.
        /// </summary>
        [Theory]
        // [Name] -> "name"; a literal is kept as it is, brackets and quotes included
        [InlineData("SELECT [Endpoints].[Name] FROM [Endpoints] WHERE [Name]='[a]''b'",
            "SELECT \"endpoints\".\"name\" FROM \"endpoints\" WHERE \"name\"='[a]''b'")]
        // dbo. prefix
        [InlineData("SELECT [Id] FROM [dbo].[Tags] JOIN dbo.func_Sec_GetAllowedEndpoints('u', 1, 1) Permissions",
            "SELECT \"id\" FROM \"tags\" JOIN func_Sec_GetAllowedEndpoints('u', 1, 1) Permissions")]
        // N'..'
        [InlineData("WHERE [Name] IN (N'a',N'b') AND [X]=N'c'", "WHERE \"name\" IN ('a','b') AND \"x\"='c'")]
        // AS 'alias'
        [InlineData("SELECT (SELECT 1) as 'Number of Searches',(SELECT 2) AS N'It''s'",
            "SELECT (SELECT 1) as \"Number of Searches\",(SELECT 2) AS \"It's\"")]
        // 0x.. binary literal
        [InlineData("UPDATE [Jobs] SET [Definition]=0x0AFF,[Empty]=0x", "UPDATE \"jobs\" SET \"definition\"='\\x0AFF'::bytea,\"empty\"='\\x'::bytea")]
        // TOP n -> LIMIT n, at the end of its own level
        [InlineData("SELECT TOP 1 [Initialized] FROM [VersionInfo] ORDER BY [Date] DESC",
            "SELECT \"initialized\" FROM \"versioninfo\" ORDER BY \"date\" DESC LIMIT 1")]
        [InlineData("SELECT CASE WHEN (EXISTS(SELECT TOP 5 DISTINCT [Id] FROM [T])) THEN 1 ELSE 0 END",
            "SELECT CASE WHEN (EXISTS(SELECT DISTINCT \"id\" FROM \"t\" LIMIT 5)) THEN 1 ELSE 0 END")]
        // OUTER / CROSS APPLY
        [InlineData("SELECT * FROM [Endpoints] OUTER APPLY func_Data_GetTasksForEndpoint([Endpoints].[Id]) [Tasks] WHERE 1=1",
            "SELECT * FROM \"endpoints\" LEFT JOIN LATERAL func_Data_GetTasksForEndpoint(\"endpoints\".\"id\") \"tasks\" ON TRUE WHERE 1=1")]
        [InlineData("SELECT * FROM [A] CROSS APPLY (SELECT [B].[X] FROM [B]) AS C", "SELECT * FROM \"a\" CROSS JOIN LATERAL (SELECT \"b\".\"x\" FROM \"b\") AS C")]
        // DELETE t FROM t JOIN ..
        [InlineData("DELETE [Logs] FROM [Logs] INNER JOIN (SELECT TOP 10 [Id] FROM [Logs]) DeletedRows ON [Logs].[Id]=[DeletedRows].[Id]",
            "DELETE FROM \"logs\" WHERE ctid IN (SELECT \"logs\".ctid FROM \"logs\" INNER JOIN (SELECT \"id\" FROM \"logs\" LIMIT 10) DeletedRows ON \"logs\".\"id\"=\"deletedrows\".\"id\")")]
        // CONVERT(VARBINARY(MAX), ..)
        [InlineData("SET [Match]=CONVERT(VARBINARY(MAX), EncryptByPassPhrase(N'p', N'v'))", "SET \"match\"=CAST(EncryptByPassPhrase('p', 'v') AS bytea)")]
        // UPDATE t SET t.c=..
        [InlineData("UPDATE [VersionInfo] SET [VersionInfo].[Initialized]=1, [VersionInfo].[Date]='x' WHERE [VersionInfo].[Id]=2",
            "UPDATE \"versioninfo\" SET \"initialized\"=1, \"date\"='x' WHERE \"versioninfo\".\"id\"=2")]
        // LIKE without an escape character
        [InlineData("WHERE [Path] LIKE N'C:\\data\\%' OR [Name] NOT LIKE '%a'", "WHERE \"path\" LIKE 'C:\\data\\%' ESCAPE '' OR \"name\" NOT LIKE '%a' ESCAPE ''")]
        // SET DEADLOCK_PRIORITY, SCOPE_IDENTITY()
        [InlineData("SET DEADLOCK_PRIORITY -5", "")]
        [InlineData("INSERT INTO [Jobs] ([Type]) VALUES (1);SELECT SCOPE_IDENTITY()", "INSERT INTO \"jobs\" (\"type\") VALUES (1);SELECT lastval()")]
        public void RewritesTheTSqlTheProductEmits(string tsql, string expected)
        {
            // The match is exact: text outside the rewritten constructs keeps its spacing and
            // case, as with the lower-case as and the unbracketed aliases Permissions, DeletedRows
            // and C.
            Assert.Equal(expected, TSqlRewriter.ToPostgreSql(tsql));
        }
    }
}
