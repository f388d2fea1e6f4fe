// Stand-in for the SQL Server command that Enterprise Library's SqlDatabase hands out: keeps the product's T-SQL
// and runs it on PostgreSQL, rewritten by TSqlRewriter. A stored procedure runs as SELECT * FROM name(values...),
// so ExecuteScalar reads the function's value and ExecuteReader its rows; ExecuteNonQuery answers the function's
// integer result (the count of rows it changed), or -1.
using System;
using System.Data;
using System.Data.Common;
using System.Linq;
using Npgsql;

namespace Microsoft.Practices.EnterpriseLibrary.Data
{
    internal class SqlServerCommand : DbCommand
    {
        private readonly NpgsqlCommand command = new NpgsqlCommand();
        private SqlServerConnection connection;
        private SqlServerTransaction transaction;

        public override string CommandText { get; set; }

        public override CommandType CommandType { get; set; }

        public override int CommandTimeout
        {
            get { return command.CommandTimeout; }
            set { command.CommandTimeout = value; }
        }

        public override bool DesignTimeVisible { get; set; }

        public override UpdateRowSource UpdatedRowSource { get; set; }

        protected override DbConnection DbConnection
        {
            get { return connection; }
            set { connection = (SqlServerConnection)value; }
        }

        protected override DbTransaction DbTransaction
        {
            get { return transaction; }
            set { transaction = (SqlServerTransaction)value; }
        }

        protected override DbParameterCollection DbParameterCollection
        {
            get { return command.Parameters; }
        }

        public override void Cancel()
        {
            command.Cancel();
        }

        /// <summary>
        /// Does nothing here; SqlCommand.Prepare creates a prepared version of the command on the
        /// server.
        /// </summary>
        public override void Prepare()
        {
        }

        protected override DbParameter CreateDbParameter()
        {
            return command.CreateParameter();
        }

        public override int ExecuteNonQuery()
        {
            if (CommandType != CommandType.StoredProcedure)
                return ToNpgsql().ExecuteNonQuery();

            // For a stored procedure this is the function's integer value, or -1 for any other
            // value; SqlCommand returns the number of rows affected.
            object result = ToNpgsql().ExecuteScalar();
            return result is int || result is long || result is short ? Convert.ToInt32(result) : -1;
        }

        public override object ExecuteScalar()
        {
            return ToNpgsql().ExecuteScalar();
        }

        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior)
        {
            return new SqlServerDataReader(ToNpgsql().ExecuteReader(behavior), CommandText);
        }

        internal NpgsqlCommand ToNpgsql()
        {
            command.Connection = connection == null ? null : connection.Inner;
            command.Transaction = transaction == null ? null : transaction.Inner;
            command.CommandText = CommandType == CommandType.StoredProcedure
                ? string.Format("SELECT * FROM {0}({1})", TSqlRewriter.ToPostgreSql(CommandText),
                    string.Join(",", command.Parameters.Select(p => "@" + p.ParameterName)))
                : TSqlRewriter.ToPostgreSql(CommandText);
            return command;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                command.Dispose();
            base.Dispose(disposing);
        }
    }
}
