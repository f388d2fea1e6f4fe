using System;
using System.Collections.Generic;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Server.Data
{
	/// <summary>
	/// A name and the id of its row in a table of names (match types, location file types, log types).
	/// </summary>
	public class NameIdPair
	{
		public string Name { get; set; }

		public int Id { get; set; }

		/// <summary>
		/// Sets the id from the name; a name that the table lacks is added to it.
		/// </summary>
		public void UpdateId(NameToIdMap map)
		{
			Id = map.GetId(Name);
		}
	}

	/// <summary>
	/// The names of a table of names ([Id], [Name]) and their ids, read once; names ignore case as the column does.
	/// </summary>
	public class NameToIdMap
	{
		private readonly DbTable table;
		private readonly DataHelper db;
		private readonly Dictionary<string, int> map = new Dictionary<string, int>(StringComparer.CurrentCultureIgnoreCase);

		public NameToIdMap(DbTable table, DataHelper db)
		{
			if (table == null)
				throw new ArgumentNullException("table");
			if (db == null)
				throw new ArgumentNullException("db");

			this.table = table;
			this.db = db;

			var select = new SqlSelect(table);
			select.AddField(SqlHelper.GetFieldName(table.RawTableName, "Id"));
			select.AddField(SqlHelper.GetFieldName(table.RawTableName, "Name"));
			using (var reader = new RowReader(select, db))
			{
				while (reader.Read())
					map[reader.GetString(1)] = reader.GetInt(0);
			}
		}

		public Dictionary<string, int> Map
		{
			get { return map; }
		}

		public int GetId(string name)
		{
			int id;
			if (!map.TryGetValue(name, out id))
			{
				var insert = new SqlInsert(table, true);
				insert.AddField(SqlHelper.GetFieldName(table.RawTableName, "Name"), name);
				id = db.ExecuteIntScalar(insert);
				map[name] = id;
			}
			return id;
		}
	}
}
