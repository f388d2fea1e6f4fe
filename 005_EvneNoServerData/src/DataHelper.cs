/*
 * Wraps an Enterprise Library database for one unit of work: each instance builds its own Database
 * from the common configuration, creates a single connection on first use, and runs text commands
 * and stored procedures through it. A transaction opened with BeginTransaction is stored on the
 * instance, and every Execute method passes it to the database while it is set, so calls between
 * BeginTransaction and Commit or Rollback share it. Scalars are turned into nullable structs, with
 * null, DBNull or failed conversion giving no value. Static helpers also run one-time schema
 * initialization and encrypt or decrypt byte arrays with a key derived from a configured
 * passphrase.
 */
using System;
using System.Configuration;
using System.Security.Cryptography;
using System.Text;
using System.IO;
using System.Linq;

using Microsoft.Practices.EnterpriseLibrary.Data;
using System.Data;
using System.Data.Common;

using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Config;

namespace EvneNo.Server.Data
{
    public class DataHelper : IDisposable
    {
        #region [DB exception handling]

        public static void HandleException(Exception ex)
        {
            // Routes every data-layer exception to the shared exception helper under the fixed
            // label "Data Access".
            ExceptionHelper.HandleException(ex, "Data Access");
        }

        #endregion

        #region [DB and commands creation]

        /// <summary>
        /// Creates a new database instance using the default database provider.
        /// </summary>
        /// <returns></returns>
        public static Database CreateDatabase()
        {
            // Each call builds a new Database from the common configuration's default provider, so
            // each DataHelper owns a separate one.
            return new DatabaseProviderFactory(ConfigHelper.CommonConfiguration()).CreateDefault();
        }

        #endregion

        /// <summary>
        /// Gets the default command timeout.
        /// </summary>
        /// <remarks>
        /// Timeout value is read from the "DbTimeout" application setting. If not found, 90 seconds is used.
        /// </remarks>
        /// <value>The default command timeout.</value>
        public static int DefaultCommandTimeout
        {
            get
            {
                int value;
                // A missing, empty or non-numeric "DbTimeout" setting falls back to 90 seconds; a
                // setting of "30" gives 30. The setting is re-read on each access.
                if (!int.TryParse(ConfigurationSettings.AppSettings["DbTimeout"], out value))
                    value = 90;

                return value;
            }
        }

        /// <summary>
        /// Converts an object that represents a vauge const into a nullable struct for an easier use by the calling client.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="scalar"></param>
        /// <returns></returns>
        static private T? GetScalar<T>(object scalar) where T : struct
        {
            // Null and DBNull both mean "no value", so a query that finds no row and one that
            // returns a NULL column look the same to callers.
            if (null == scalar || Convert.IsDBNull(scalar))
                return null;

            try
            {
                // Convert.ChangeType handles widening and parsing, e.g. a decimal 42 or the string
                // "42" become int 42; an input like "abc" throws and is mapped to null below.
                return (T)Convert.ChangeType(scalar, typeof(T));
            }
            catch (Exception)
            {
                return null;
            }
        }

        private object ExecuteScalarInternal<T>(ISqlClause sql)
        {
            if (null == sql)
                throw new ArgumentNullException("sql", @"sql is null.");

            // Without an open transaction the database runs the command on its own; with one, it
            // runs inside that transaction on the transaction's connection.
            if (null == Transaction)
                return Db.ExecuteScalar(CreateCommand(sql));

            return Db.ExecuteScalar(CreateCommand(sql), Transaction);
        }

        public T? ExecuteStoredProcedureNScalar<T>(string spName, params object[] parameters) where T : struct
        {
            if (null == spName)
                throw new ArgumentNullException("spName", @"spName is null.");

            // Same transaction rule as for text commands; the raw result is then converted through
            // GetScalar.
            if (null == Transaction)
                return GetScalar<T>(Db.ExecuteScalar(CreateStoredProcedureCommand(spName, parameters)));

            return GetScalar<T>(Db.ExecuteScalar(CreateStoredProcedureCommand(spName, parameters), Transaction));
        }

        public T ExecuteStoredProcedureScalar<T>(string spName, params object[] parameters) where T : struct 
        {
            // Null, DBNull and unconvertible results all end up in the exception below, so callers
            // cannot tell these cases apart.
            T? value = ExecuteStoredProcedureNScalar<T>(spName, parameters);
            if (value.HasValue)
                return value.Value;

            throw new DataProcessingException(string.Format("The '{0}' did not execute properly.", spName));
        }

        #region Crypto

        public static string SqlServerPassPhrase
        {
            // Read from the common app settings on every access; both encryption and decryption
            // use this value, so changing it makes previously encrypted data undecryptable.
            get { return ConfigHelper.GetCommonAppSettingsValue("SqlServerPassPhrase"); }
        }

        public static string RSAPrivateKey
        {
            // Read from the common app settings on every access.
            get { return ConfigHelper.GetCommonAppSettingsValue("RSAPrivateKey"); }
        }

        #endregion
        
        #region [Constructor/destructor]

        public DataHelper()
            : this(DefaultCommandTimeout)
        {
        }

        public DataHelper(int commandTimeout)
        {
            // The timeout is fixed per instance and copied onto every command this helper creates.
            CommandTimeout = commandTimeout;
            Db = DataHelper.CreateDatabase();
        }

		#endregion

        /// <summary>
        /// The database connection to be used by the helper.
        /// </summary>
        public Database Db { get; private set; }

        /// <summary>
        /// Kept in a field so Dispose can release the connection without creating one when it was
        /// never used.
        /// </summary>
        private DbConnection connection; //!< Lazy-initialized DB connection.
        
        /// <summary>
        /// The underlying database connection. You can safely use it with other database
        /// access helpers when an instance of the new one is required.
        /// </summary>
        public DbConnection Connection
        {
            get
            {
                // The connection is created on first access and is not opened here;
                // BeginTransaction opens it, otherwise the database opens connections for the
                // commands it runs.
                if (null == connection)
                    connection = Db.CreateConnection();

                return connection;
            }
            private set
            {
                connection = value;
            }
        }

        /// <summary>
        /// Command execution timeout.
        /// </summary>
        public int CommandTimeout { get; private set; }

        /// <summary>
        /// Current transaction object.
        /// </summary>
        public DbTransaction Transaction { get; private set; }

        public DbCommand CreateCommand(ISqlClause sql)
        {
            if (null == sql)
                throw new ArgumentNullException("sql", "sql is null.");

            // The clause is rendered to SQL text with ToString and handled by the string overload.
            return CreateCommand(sql.ToString());
        }

        public DbCommand CreateCommand(string sql)
        {
            if (string.IsNullOrEmpty(sql))
                throw new ArgumentException("sql is null or empty.", "sql");

            // Creating the command from Connection forces the lazy connection to exist and ties
            // the command to it.
            DbCommand command = Connection.CreateCommand();
            command.CommandType = CommandType.Text;
            command.CommandText = sql;
            command.CommandTimeout = CommandTimeout;

            return command;
        }

        /// <summary>
        /// A command of the sql whose parameters @p0, @p1, ... take the values in their order.
        /// </summary>
        public DbCommand CreateCommand(string sql, params object[] values)
        {
            // The overload with parameters names them "p0", "p1", … by position and stores null as
            // DBNull; for example ("… @p0 … @p1", 5, null) gives p0 = 5 and p1 = DBNull.
            DbCommand command = CreateCommand(sql);
            for (int i = 0; i < values.Length; i++)
            {
                DbParameter parameter = command.CreateParameter();
                parameter.ParameterName = "p" + i;
                parameter.Value = values[i] ?? DBNull.Value;
                command.Parameters.Add(parameter);
            }

            return command;
        }

        public DbCommand CreateStoredProcedureCommand(string sp, params object[] parameters)
        {
            if (string.IsNullOrEmpty(sp))
                throw new ArgumentException("sp is null or empty.", "sp");

            // The Enterprise Library call builds the procedure command and applies the parameter
            // values in order; only the timeout is added here.
            DbCommand command = Db.GetStoredProcCommand(sp, parameters);
            command.CommandTimeout = CommandTimeout;

            return command;
        }

        #region [Transaction management]

        /// <summary>
        /// Begins transation using serialized isolation level
        /// </summary>
		public void BeginTransaction()
        {
            // Serializable is the default isolation level for transactions opened without one.
            BeginTransaction(IsolationLevel.Serializable);
        }

        /// <summary>
        /// Begins transaction using the specified isolation level
        /// </summary>
        /// <param name="level"></param>
		public void BeginTransaction(IsolationLevel level)
        {
            // Make sure another transaction is not already in progress
            if (null != Transaction)
                throw new ApplicationException("Another transaction is already in progress.");

            // Open the connection if necessary
            if (Connection.State != ConnectionState.Open)
            {
                try
                {
                    // Open failures surface as ApplicationException with the original exception as
                    // the inner one.
                    Connection.Open();
                }
                catch (System.SystemException e)
                {
                    throw new ApplicationException("Failed to open database connection", e);
                }
            }

            // Finally, start the transaction
            Transaction = Connection.BeginTransaction(level);
        }

        /// <summary>
        /// Clearing the property after disposing is what lets a later BeginTransaction succeed.
        /// </summary>
        private void DisposeTransaction()
        {
            if (null != Transaction)
            {
                Transaction.Dispose();
                Transaction = null;
            }
        }

        #endregion

        #region [IDisposable members]
        
        public void Dispose()
        {
            // The transaction is disposed before the connection it runs on; an uncommitted one is
            // left without a commit.
            DisposeTransaction();
            if (null != connection)
            {
                connection.Dispose();
                connection = null;
            }
        }

        #endregion

        public void CommitTransaction()
        {
            if (null == Transaction)
                throw new ApplicationException("There is no transaction in progress.");

            // The transaction is cleared only after Commit returns normally.
            Transaction.Commit();
            DisposeTransaction();
        }

        public void RollbackTransaction()
        {
            // Rolling back with no open transaction does nothing, so error paths can call it
            // without checking first.
            if (null == Transaction)
                return;

            Transaction.Rollback();
            DisposeTransaction();
        }

        #region [ExecuteScalar() helpers]

        public T? ExecuteNScalar<T>(ISqlClause sql) where T : struct
        {
            // Null, DBNull and unconvertible results become null instead of throwing.
            return DataHelper.GetScalar<T>(ExecuteScalarInternal<T>(sql));
        }

        /// <summary>
        /// Executes SQL query, that returns single value
        /// </summary>
        /// <param name="sql">SQL to execute</param>
        /// <typeparam name="T">Type of result</typeparam>
        public T ExecuteScalar<T>(ISqlClause sql) where T : struct
        {
            T? value = ExecuteNScalar<T>(sql);
            if (value.HasValue)
                return value.Value;

            // Reached for NULL results, empty result sets and conversion failures alike.
            throw new DataProcessingException("The SQL statement did not execute properly.");
        }

        public int? ExecuteNIntScalar(ISqlClause sql)
        {
            return ExecuteNScalar<Int32>(sql);
        }

        public int ExecuteIntScalar(ISqlClause sql)
        {
            return ExecuteScalar<Int32>(sql);
        }

        public string ExecuteNStringScalar(ISqlClause sql)
        {
            // The "as" cast returns null for DBNull, for no row, and for any non-string result
            // such as an int column.
            return ExecuteScalarInternal<string>(sql) as string;
        }

        #endregion

        #region [ExecuteNonQuery() helpers]

        /// <summary>
        /// Executes SQL query, that returns nothing
        /// </summary>
        /// <param name="sql">SQL to execute</param>
        public int ExecuteNonQuery(ISqlClause sql)
        {
            // The command is disposed after execution; the return value is the affected-row count
            // reported by the database.
            using (DbCommand command = CreateCommand(sql))
            {
                if (null == Transaction)
                    return Db.ExecuteNonQuery(command);

                return Db.ExecuteNonQuery(command, Transaction);
            }
        }

        #endregion

        #region [Execute[Scalar, NonQuery]StoredProcedure() helpers]

        public int ExecuteStoredProcedure(string spName, params object[] parameters)
        {
            // Same transaction rule and disposal as ExecuteNonQuery, but for a stored procedure
            // with positional values.
            using (DbCommand command = CreateStoredProcedureCommand(spName, parameters))
            {
                if (null == Transaction)
                    return Db.ExecuteNonQuery(command);

                return Db.ExecuteNonQuery(command, Transaction);
            }
        }

        /// <summary>
        /// Executes stored procedure, that returns int scalar (like '@RETURN_VALUE')
        /// </summary>
        /// <param name="spName"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        public int ExecuteStoredProcedureIntScalar(string spName, params object[] parameters)
        {
            return ExecuteStoredProcedureScalar<int>(spName, parameters);
        }

        /// <summary>
        /// Executes stored procedure, that returns int scalar (like '@RETURN_VALUE')
        /// </summary>
        /// <param name="spName"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        public int? ExecuteStoredProcedureNIntScalar(string spName, params object[] parameters)
        {
            return ExecuteStoredProcedureNScalar<int>(spName, parameters);
        }

        #endregion

        #region [DataSets / DataReaders / DataTables helpers]

        /// <summary>
        /// Executes SQL query, that returns collection of records
        /// </summary>
        /// <param name="sql">SQL to execute</param>
        public DataTable ExecuteTable(ISqlClause sql)
        {
            DataSet result;
            using (DbCommand command = CreateCommand(sql))
            {
                if (null == Transaction)
                    result = Db.ExecuteDataSet(command);
                else
                    result = Db.ExecuteDataSet(command, Transaction);
            }
            
            // Only the first result table is returned; any further result sets are dropped. It
            // remains usable after the command is disposed.
            if (null != result && result.Tables.Count > 0)
                return result.Tables[0];

            throw new DataProcessingException(
                    string.Format("The data for the SQL statement was not retrieved"));
        }

        #endregion

		#region [Schema initialization]

		public static void InitializeDb(params Action<DataHelper>[] regenerators)
		{
            // Reads Initialized from the single VersionInfo row that the Date ordering puts first.
            var sql = new SqlSelect(DbSchema.VersionInfo);
            sql.Top = 1;
            sql.AddField(DbSchema.VersionInfo.Initialized);
            sql.Order.Add(new SqlOrder(DbSchema.VersionInfo.Date, false));

            using (var dataHelper = new DataHelper())
            {
                bool? isInitialized = dataHelper.ExecuteNScalar<bool>(sql);
                // A NULL, false or missing flag all lead to regeneration; only true skips it.
                if (isInitialized.HasValue && isInitialized.Value)
                    return;

                // All regenerators and the flag update share one serializable transaction; if any
                // of them throws, disposing the helper leaves that transaction uncommitted.
                dataHelper.BeginTransaction();

                foreach (Action<DataHelper> regenerator in regenerators)
                    regenerator(dataHelper);

                var updateSql = new SqlUpdate(DbSchema.VersionInfo);
                updateSql.AddField(DbSchema.VersionInfo.Initialized, 1);
                // The Initialized flag is set to 1 inside the same transaction, so the schema
                // counts as initialized only if every regenerator succeeded.
                dataHelper.ExecuteNonQuery(updateSql);

                dataHelper.CommitTransaction();
            }
		}

		#endregion

        public void SetDeadLockPriority(Int32 priority)
        {
            // Runs as an ordinary text command, so it joins the current transaction when one is
            // open.
            ExecuteNonQuery(SqlHelper.GetDeadLockPriority(priority));
        }

        /// <summary>
        /// All rows but rows defined by SqlSelect are selected into temporary table and each such temp table is deleted via 'select top' with specified size.
        /// This method is used to mitigate SQL query unresponsiveness issue with report_delete statements
        /// </summary>
        /// <param name="sql"></param>
        /// <param name="batchSize"></param>
        /// <param name="tableToDelete"></param>
        /// <param name="id"></param>
        /// <param name="isStop">returns true if deletion should be aborted otherwise returns false</param>
        /// <returns>returns true if deletion was successfull otherwise false</returns>
        public bool DeleteInBatches(SqlSelect sql, uint batchSize, DbTable tableToDelete, String id, Func<bool> isStop)
        {
            // The delete statement is built once and reused for every batch.
            SqlDelete deleteBatchSql = SqlHelper.CreateDeleteTopRowsSql(sql, batchSize, tableToDelete, id);
            int rowsDeleted;
            do
            {
                // Each batch runs in its own transaction, so no transaction may be open when this
                // is called or BeginTransaction throws.
                this.BeginTransaction();
                try
                {
                    rowsDeleted = ExecuteNonQuery(deleteBatchSql);
                }
                catch
                {
                    this.RollbackTransaction();
                    throw;
                }
                // The stop check runs after each delete; the current batch is rolled back but
                // batches committed earlier stay deleted.
                if (isStop != null && isStop())
                {
                    this.RollbackTransaction();
                    return false;
                }
                this.CommitTransaction();
            } while (rowsDeleted >= batchSize);
            return true;
        }

        public static byte[] EncryptData(byte[] data)
        {
            // Null or empty input gives null, not an empty array.
            if (data == null || data.Length == 0)
                return null;

            const Int32 DeriveBytesSaltSize = 16;

            // This constructor generates a random 16-byte salt, so encrypting the same input twice
            // gives different output.
            Rfc2898DeriveBytes deriveBytes = new Rfc2898DeriveBytes(SqlServerPassPhrase, DeriveBytesSaltSize);

            RijndaelManaged symKey = new RijndaelManaged();

            // Key and IV come from consecutive GetBytes calls: 32 bytes of key, then the next 16
            // as IV. DecryptData must request them in the same order to get the same values.
            using (var cryptoEncryptor = symKey.CreateEncryptor(deriveBytes.GetBytes(DeriveBytesSaltSize * 2), deriveBytes.GetBytes(DeriveBytesSaltSize)))
            using (MemoryStream resultStream = new MemoryStream())
            {
                // Output layout is the 16-byte salt followed by the ciphertext; e.g. a 5-byte
                // input padded to one 16-byte block gives 32 bytes in total.
                resultStream.Write(deriveBytes.Salt, 0, DeriveBytesSaltSize);

                using (CryptoStream cryptoStream = new CryptoStream(resultStream, cryptoEncryptor, CryptoStreamMode.Write))
                {
                    // Disposing the CryptoStream at the end of this block writes the final padded
                    // block, which must happen before ToArray reads the buffer.
                    cryptoStream.Write(data, 0, data.Length);
                }

                return resultStream.ToArray();
            }

        }

        public static byte[] DecryptData(byte[] data)
        {
            if (data == null || data.Length < 16)
                throw new ArgumentException("The input data array is too small");

            const Int32 DeriveBytesSaltSize = 16;

            byte[] salt = new byte[DeriveBytesSaltSize];
            // The first 16 bytes are the salt that EncryptData wrote in front of the ciphertext.
            Array.Copy(data, salt, DeriveBytesSaltSize);

            Rfc2898DeriveBytes deriveBytes = new Rfc2898DeriveBytes(SqlServerPassPhrase, salt);

            RijndaelManaged symKey = new RijndaelManaged();

            // Uses the same order of derivation as EncryptData: 32 key bytes, then 16 IV bytes.
            using (var cryptoDecryptor = symKey.CreateDecryptor(deriveBytes.GetBytes(DeriveBytesSaltSize * 2), deriveBytes.GetBytes(DeriveBytesSaltSize)))
            using (MemoryStream resultStream = new MemoryStream())
            {
                using (CryptoStream cryptoStream = new CryptoStream(resultStream, cryptoDecryptor, CryptoStreamMode.Write))
                {
                    // Only the bytes after the salt are decrypted; closing the stream at the end
                    // of the block finishes the last block and removes its padding.
                    cryptoStream.Write(data, DeriveBytesSaltSize, data.Length - DeriveBytesSaltSize);
                }

                return resultStream.ToArray();
            }

        }
	}
}
