/*
 * Runs the Enterprise Library Database API against the default configured database, here
 * PostgreSQL, calling a stored function by T-SQL style names and executing T-SQL text. A probe
 * table and function are created first and dropped in finally, so a failing assertion does not
 * leave them behind.
 */
using System.Data;
using Microsoft.Practices.EnterpriseLibrary.Common.Configuration;
using Microsoft.Practices.EnterpriseLibrary.Data;
using Xunit;

namespace EvneNo.Tests.EnterpriseLibrary
{
    public class DatabaseTests
    {
        [Fact]
        public void RunsStoredProceduresAndRewrittenSqlOnPostgreSql()
        {
            Database db = new DatabaseProviderFactory(new SystemConfigurationSource()).CreateDefault();
            db.ExecuteNonQuery(db.GetSqlStringCommand(
                "DROP TABLE IF EXISTS el_probe; CREATE TABLE el_probe (id serial PRIMARY KEY, name text, flag boolean, data bytea);"
                + "CREATE OR REPLACE FUNCTION el_probe_add(p_name text, p_flag boolean, p_data bytea) RETURNS integer LANGUAGE plpgsql AS $$"
                + " BEGIN INSERT INTO el_probe (name, flag, data) VALUES (p_name, p_flag, p_data); RETURN lastval(); END $$"));
            try
            {
                // The bracket-free dbo. name in mixed case is expected to reach the lower-case
                // function, which returns lastval(), so the first row of the new table gives 1.
                Assert.Equal(1, db.ExecuteScalar(db.GetStoredProcCommand("dbo.EL_Probe_Add", "first", true, new byte[] { 1, 255 })));
                // A null argument is passed as NULL, and the call is expected to give 2 for the
                // second row.
                Assert.Equal(2, db.ExecuteNonQuery(db.GetStoredProcCommand("EL_Probe_Add", "second", false, null)));

                using (var connection = db.CreateConnection())
                {
                    connection.Open();
                    using (var transaction = connection.BeginTransaction())
                    {
                        // T-SQL with TOP, brackets, a 0x literal, an N'' literal and a quoted
                        // alias runs inside the transaction; ordered by Id, the first row is the
                        // one named first.
                        DataTable table = db.ExecuteDataSet(db.GetSqlStringCommand(
                            "SELECT TOP 1 [Name] AS 'Label' FROM [dbo].[EL_Probe] WHERE [Data]=0x01FF OR [Name]<>N'first' ORDER BY [Id]"), transaction).Tables[0];
                        Assert.Equal("first", table.Rows[0]["Label"]);
                    }
                }
            }
            finally
            {
                db.ExecuteNonQuery(db.GetSqlStringCommand("DROP TABLE el_probe; DROP FUNCTION el_probe_add"));
            }
        }
    }
}
