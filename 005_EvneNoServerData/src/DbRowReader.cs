/*
 * Wraps one DbCommand and the DbDataReader it produces. Init builds a text command from an
 * ISqlClause, or takes a given command. It attaches the connection, transaction and timeout, opens
 * the connection if needed and runs the command. Read then moves through the rows, and the getters
 * convert the current row's columns by ordinal. Dispose releases the reader and then the command,
 * which clears both so that Init can run again.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Data.SqlTypes;
using System.Globalization;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Server.Data
{
	/// <summary>
	/// Reads the rows of a command. The getters convert the values the provider gives into the types
	/// asked for; GetN* give null for NULL, GetEString an empty string, the others throw on NULL.
	/// </summary>
	public class DbRowReader : IDisposable
	{
		/// <summary>
		/// Null before Init and after Dispose. Read and the getters use it directly, so calling
		/// them at those times throws NullReferenceException.
		/// </summary>
		public DbDataReader Reader { get; private set; }

		protected DbCommand Command { get; private set; }

		/// <summary>
		/// The clause becomes the command text through its ToString.
		/// </summary>
		public void Init(ISqlClause sql, CommandBehavior behavior, DbConnection connection, DbTransaction transaction, int commandTimeout)
		{
			if (sql == null)
			{
				throw new ArgumentNullException("sql", "sql is null.");
			}
			if (connection == null)
			{
				throw new ArgumentNullException("connection", "connection is null.");
			}

			DbCommand command = connection.CreateCommand();
			command.CommandType = CommandType.Text;
			command.CommandText = sql.ToString();
			// The second overload does the remaining checks, the wiring and the execution.
			Init(command, behavior, connection, transaction, commandTimeout);
		}

		public void Init(DbCommand command, CommandBehavior behavior, DbConnection connection, DbTransaction transaction, int commandTimeout)
		{
			if (command == null)
			{
				throw new ArgumentNullException("command", "command is null.");
			}
			if (connection == null)
			{
				throw new ArgumentNullException("connection", "connection is null.");
			}
			// Blocks a second Init while a reader is open. Dispose nulls Reader, which allows Init
			// again.
			if (Reader != null)
			{
				throw new InvalidOperationException("The reader is already initialized.");
			}

			command.Connection = connection;
			// A null transaction is passed through unchecked.
			command.Transaction = transaction;
			command.CommandTimeout = commandTimeout;
			Command = command;

			// A connection that was already open stays open for its owner. One opened here gets
			// CloseConnection, so disposing the reader closes it again.
			if (connection.State != ConnectionState.Open)
			{
				// opened for this reader only
				connection.Open();
				behavior |= CommandBehavior.CloseConnection;
			}

			Reader = command.ExecuteReader(behavior);
		}

		public bool Read()
		{
			return Reader.Read();
		}

		public bool IsNull(int i)
		{
			return Reader.IsDBNull(i);
		}

		public object GetValue(int i)
		{
			return Reader.GetValue(i);
		}

		public object GetNValue(int i)
		{
			// Gives null where GetValue would give DBNull.Value.
			return IsNull(i) ? null : Reader.GetValue(i);
		}

		private object GetNotNull(int i)
		{
			object value = Reader.GetValue(i);
			// Checked before any conversion, so a NULL column raises SqlNullValueException rather
			// than the InvalidCastException that Convert throws on DBNull.
			if (value is DBNull)
			{
				throw new SqlNullValueException();
			}
			return value;
		}

		public int GetInt(int i)
		{
			// Convert widens or narrows other numeric types and parses strings. For example, a
			// long 42 becomes 42, the string "42" becomes 42, and a value above Int32.MaxValue
			// throws OverflowException.
			return Convert.ToInt32(GetNotNull(i), CultureInfo.InvariantCulture);
		}

		public int? GetNInt(int i)
		{
			return IsNull(i) ? (int?)null : GetInt(i);
		}

		public long GetLong(int i)
		{
			return Convert.ToInt64(GetNotNull(i), CultureInfo.InvariantCulture);
		}

		public long? GetNLong(int i)
		{
			return IsNull(i) ? (long?)null : GetLong(i);
		}

		public short GetShort(int i)
		{
			return Convert.ToInt16(GetNotNull(i), CultureInfo.InvariantCulture);
		}

		public byte GetByte(int i)
		{
			return Convert.ToByte(GetNotNull(i), CultureInfo.InvariantCulture);
		}

		public bool GetBool(int i)
		{
			// Numbers convert as nonzero to true. Strings must be "True" or "False", ignoring
			// case, or a FormatException follows.
			return Convert.ToBoolean(GetNotNull(i), CultureInfo.InvariantCulture);
		}

		public string GetString(int i)
		{
			return Convert.ToString(GetNotNull(i), CultureInfo.InvariantCulture);
		}

		public string GetNString(int i)
		{
			return IsNull(i) ? null : GetString(i);
		}

		public string GetEString(int i)
		{
			// A NULL column gives "", and a value "abc" gives "abc".
			return GetNString(i) ?? string.Empty;
		}

		public Guid GetGuid(int i)
		{
			// A Guid can come back as a Guid, as a byte array, or as text, depending on the
			// provider and column type.
			object value = GetNotNull(i);
			if (value is Guid)
			{
				return (Guid)value;
			}
			var bytes = value as byte[];
			// The byte[] constructor needs exactly 16 bytes and throws ArgumentException
			// otherwise. Text is parsed by the Guid(string) constructor.
			return bytes != null ? new Guid(bytes) : new Guid(Convert.ToString(value, CultureInfo.InvariantCulture));
		}

		public Guid? GetNGuid(int i)
		{
			return IsNull(i) ? (Guid?)null : GetGuid(i);
		}

		public DateTime GetDateTime(int i)
		{
			return Convert.ToDateTime(GetNotNull(i), CultureInfo.InvariantCulture);
		}

		public DateTime? GetNDateTime(int i)
		{
			return IsNull(i) ? (DateTime?)null : GetDateTime(i);
		}

		public byte[] GetBytes(int i)
		{
			// Unlike the other non-N getters, this gives null for NULL, and also for any value
			// that is not a byte array.
			return GetNValue(i) as byte[];
		}

		/// <summary>
		/// Loads the rows into the table, the reader's fields into its columns by their order.
		/// With no table given, one is made with the reader's fields as its columns.
		/// </summary>
		public DataTable FillByOrdinals(DataTable table)
		{
			if (table == null)
			{
				table = new DataTable();
				for (int i = 0; i < Reader.FieldCount; i++)
				{
					string name = Reader.GetName(i);
					// a repeated name is left for the table to make up
					table.Columns.Add(table.Columns.Contains(name) ? null : name, Reader.GetFieldType(i));
				}
			}

			// Only the overlap is copied. For example, a 3-column table and a 5-field reader copy
			// fields 0 to 2, and any extra table columns get their defaults.
			var values = new object[Math.Min(table.Columns.Count, Reader.FieldCount)];
			// Index upkeep and constraint checks wait until EndLoadData, which can then throw
			// ConstraintException.
			table.BeginLoadData();
			// Loading starts at the reader's current position, so rows already consumed by Read
			// are not loaded.
			while (Reader.Read())
			{
				for (int i = 0; i < values.Length; i++)
				{
					values[i] = Reader.GetValue(i);
				}
				// With a primary key on the table, a row with a matching key is updated instead of
				// added. Rows are accepted, so they end up Unchanged. The values are copied into
				// the row, which lets the same array be reused on each pass.
				table.LoadDataRow(values, true);
			}
			table.EndLoadData();
			return table;
		}

		/// <summary>
		/// The reader goes first; with CloseConnection set, this closes a connection that Init
		/// opened. A second call does nothing.
		/// </summary>
		public void Dispose()
		{
			if (Reader != null)
			{
				Reader.Dispose();
				Reader = null;
			}
			if (Command != null)
			{
				Command.Dispose();
				Command = null;
			}
		}
	}
}
