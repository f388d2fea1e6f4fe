using System;
using System.Data;
using System.Data.SQLite;
using System.Globalization;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Server.Data
{
	/// <summary>
	/// Reads an SQLite file that an endpoint uploaded (match data, logs in the Database format), optionally
	/// protected with a pass phrase, through the SQL builder.
	/// </summary>
	public class SQLiteDataHelper : IDisposable
	{
		public SQLiteDataHelper(string path)
			: this(path, null)
		{
		}

		public SQLiteDataHelper(string path, string key)
		{
			Open(path, key);
		}

		public SQLiteConnection Connection { get; private set; }

		/// <summary>
		/// The reader that OpenReader opened.
		/// </summary>
		public DbRowReader Reader { get; private set; }

		/// <summary>
		/// Sets the connection to the file with the pass phrase (none when null); the caller opens it.
		/// </summary>
		public void Open(string path, string key)
		{
			if (string.IsNullOrEmpty(path))
				throw new ArgumentNullException("path");

			Dispose();
			var builder = new SQLiteConnectionStringBuilder { DataSource = path, FailIfMissing = true };
			if (key != null)
				builder.Password = key;
			Connection = new SQLiteConnection(builder.ConnectionString);
		}

		public DbRowReader CreateReader(ISqlClause sql)
		{
			var reader = new DbRowReader();
			reader.Init(sql, CommandBehavior.Default, Connection, null, 0);
			return reader;
		}

		public void OpenReader(ISqlClause sql)
		{
			if (Reader != null)
				Reader.Dispose();
			Reader = CreateReader(sql);
		}

		/// <summary>
		/// A date as the files hold it (text); null when there is none or it can't be read.
		/// </summary>
		public static DateTime? ParseDate(string value)
		{
			DateTime date;
			if (string.IsNullOrEmpty(value) || !DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, out date))
				return null;
			return date;
		}

		public void Dispose()
		{
			if (Reader != null)
			{
				Reader.Dispose();
				Reader = null;
			}
			if (Connection != null)
			{
				Connection.Dispose();
				Connection = null;
			}
		}
	}
}
