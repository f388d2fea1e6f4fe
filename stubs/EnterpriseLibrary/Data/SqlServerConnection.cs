// Stand-in for the SQL Server connection and transaction that Enterprise Library's SqlDatabase hands out:
// a PostgreSQL (Npgsql) connection whose commands take T-SQL.
using System.Data;
using System.Data.Common;
using Npgsql;

namespace Microsoft.Practices.EnterpriseLibrary.Data
{
    internal class SqlServerConnection : DbConnection
    {
        public SqlServerConnection(string connectionString)
        {
            Inner = new NpgsqlConnection(connectionString);
        }

        internal NpgsqlConnection Inner { get; private set; }

        public override string ConnectionString
        {
            get { return Inner.ConnectionString; }
            set { Inner.ConnectionString = value; }
        }

        public override string Database
        {
            get { return Inner.Database; }
        }

        public override string DataSource
        {
            get { return Inner.DataSource; }
        }

        public override string ServerVersion
        {
            get { return Inner.ServerVersion; }
        }

        public override ConnectionState State
        {
            get { return Inner.State; }
        }

        public override void ChangeDatabase(string databaseName)
        {
            Inner.ChangeDatabase(databaseName);
        }

        public override void Open()
        {
            Inner.Open();
        }

        public override void Close()
        {
            Inner.Close();
        }

        // SQL Server's SERIALIZABLE locks what it reads and sees what others committed before; PostgreSQL's works
        // on a snapshot taken at the first statement. READ COMMITTED reads as SQL Server does.
        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
        {
            return new SqlServerTransaction(this, Inner.BeginTransaction(isolationLevel == IsolationLevel.Serializable ? IsolationLevel.ReadCommitted : isolationLevel));
        }

        protected override DbCommand CreateDbCommand()
        {
            return new SqlServerCommand { Connection = this };
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                Inner.Dispose();
            base.Dispose(disposing);
        }
    }

    internal class SqlServerTransaction : DbTransaction
    {
        private readonly SqlServerConnection connection;

        public SqlServerTransaction(SqlServerConnection connection, NpgsqlTransaction inner)
        {
            this.connection = connection;
            Inner = inner;
        }

        internal NpgsqlTransaction Inner { get; private set; }

        protected override DbConnection DbConnection
        {
            // Still answers the connection after Commit or Rollback; SqlTransaction's Connection
            // is null once the transaction has ended.
            get { return connection; }
        }

        public override IsolationLevel IsolationLevel
        {
            // Reads ReadCommitted when Serializable was asked for, since the connection
            // substitutes it; SqlTransaction reports the level it was begun with.
            get { return Inner.IsolationLevel; }
        }

        public override void Commit()
        {
            Inner.Commit();
        }

        public override void Rollback()
        {
            Inner.Rollback();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                Inner.Dispose();
            base.Dispose(disposing);
        }
    }
}
