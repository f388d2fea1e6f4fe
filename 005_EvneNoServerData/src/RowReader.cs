/*
 * DbRowReader built either from an SQL clause or from a stored procedure name with positional
 * parameters. Both paths hand Init the connection, transaction and command timeout of the given
 * DataHelper, so a reader opened after BeginTransaction on that helper gets its transaction.
 */
using System;
using System.Data;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Server.Data
{
	public class RowReader : DbRowReader
	{
		public RowReader(ISqlClause sql, DataHelper db)
			: this(sql, CommandBehavior.Default, db)
		{
		}

		public RowReader(ISqlClause sql, CommandBehavior behavior, DataHelper db)
		{
			// The helper is checked first because Init reads several of its members.
			if (db == null)
			{
				throw new ArgumentNullException("db", "db is null.");
			}
			Init(sql, behavior, db.Connection, db.Transaction, db.CommandTimeout);
		}

		public RowReader(string spName, CommandBehavior behavior, DataHelper db, params object[] parameters)
		{
			if (spName == null)
			{
				throw new ArgumentNullException("spName", "spName is null.");
			}
			if (db == null)
			{
				throw new ArgumentNullException("db", "db is null.");
			}

			// The parameters go in order to GetStoredProcCommand, which builds the command before
			// Init runs.
			Init(db.Db.GetStoredProcCommand(spName, parameters), behavior, db.Connection, db.Transaction, db.CommandTimeout);
		}
	}
}
