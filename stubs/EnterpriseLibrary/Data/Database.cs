// Stand-in for Enterprise Library Data's Database (SqlDatabase): runs the product's commands on PostgreSQL through Npgsql.
// Text commands are T-SQL rewritten by TSqlRewriter; a stored procedure is the PostgreSQL function of the same name,
// called with the values in their order.
using System;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.Linq;
using Npgsql;
using NpgsqlTypes;

namespace Microsoft.Practices.EnterpriseLibrary.Data
{
    /// <summary>
    /// This class is concrete here and is built from a connection string alone, and it offers only
    /// scalar, non-query and DataSet execution; Enterprise Library's Database is abstract, and its
    /// constructor also takes a DbProviderFactory.
    /// </summary>
    public class Database
    {
        private readonly string connectionString;

        public Database(string connectionString)
        {
            this.connectionString = connectionString;
        }

        public DbConnection CreateConnection()
        {
            return new SqlServerConnection(connectionString);
        }

        public DbCommand GetSqlStringCommand(string query)
        {
            return new SqlServerCommand { CommandType = CommandType.Text, CommandText = query };
        }

        /// <summary>
        /// The values are sent untyped, as text, so that PostgreSQL converts each one to the type the function
        /// declares at its position, as SQL Server converts a procedure's arguments.
        /// </summary>
        public DbCommand GetStoredProcCommand(string storedProcedureName, params object[] parameterValues)
        {
            var command = new SqlServerCommand { CommandType = CommandType.StoredProcedure, CommandText = storedProcedureName };
            for (int i = 0; parameterValues != null && i < parameterValues.Length; i++)
                command.Parameters.Add(new NpgsqlParameter("p" + i, NpgsqlDbType.Unknown) { Value = ToText(parameterValues[i]) });
            return command;
        }

        private static object ToText(object value)
        {
            if (value == null || value is DBNull)
                return DBNull.Value;
            if (value is bool)
                return (bool)value ? "1" : "0";
            if (value is DateTime)
                return ((DateTime)value).ToString("yyyy-MM-dd HH:mm:ss.ffffff", CultureInfo.InvariantCulture);
            if (value is byte[])
                return "\\x" + string.Concat(((byte[])value).Select(b => b.ToString("x2")));
            if (value is Enum)
                return Convert.ToInt64(value).ToString(CultureInfo.InvariantCulture);
            return Convert.ToString(value, CultureInfo.InvariantCulture);
        }

        public object ExecuteScalar(DbCommand command)
        {
            using (OpenConnection(command))
                return command.ExecuteScalar();
        }

        public object ExecuteScalar(DbCommand command, DbTransaction transaction)
        {
            PrepareCommand(command, transaction);
            return command.ExecuteScalar();
        }

        public int ExecuteNonQuery(DbCommand command)
        {
            using (OpenConnection(command))
                return command.ExecuteNonQuery();
        }

        public int ExecuteNonQuery(DbCommand command, DbTransaction transaction)
        {
            PrepareCommand(command, transaction);
            return command.ExecuteNonQuery();
        }

        public DataSet ExecuteDataSet(DbCommand command)
        {
            using (OpenConnection(command))
                return Fill(command);
        }

        public DataSet ExecuteDataSet(DbCommand command, DbTransaction transaction)
        {
            PrepareCommand(command, transaction);
            return Fill(command);
        }

        private DbConnection OpenConnection(DbCommand command)
        {
            DbConnection connection = CreateConnection();
            connection.Open();
            command.Connection = connection;
            command.Transaction = null;
            return connection;
        }

        private static void PrepareCommand(DbCommand command, DbTransaction transaction)
        {
            command.Connection = transaction.Connection;
            command.Transaction = transaction;
        }

        private static DataSet Fill(DbCommand command)
        {
            var result = new DataSet();
            using (var adapter = new NpgsqlDataAdapter(((SqlServerCommand)command).ToNpgsql()))
                adapter.Fill(result);
            var names = SqlServerDataReader.NamesOf(command.CommandText);
            foreach (DataTable table in result.Tables)
                foreach (DataColumn column in table.Columns)
                    column.ColumnName = SqlServerDataReader.NameOf(names, column.ColumnName);
            return result;
        }
    }
}
