namespace EvneNo.Services.Processing.MatchDataImport
{
	using System.Collections.Generic;

	using EvneNo.Server.Data;
	using EvneNo.Server.Data.Matches;
	using EvneNo.Server.Data.SqlBuilder;

	/// <summary>
	/// The endpoint location mappings of the EndpointsMappings table.
	/// </summary>
	public class Mappings : List<Mapping>
	{
		/// <summary>
		/// Loads the mappings; with remapOnly, only those whose data is still to be remapped.
		/// </summary>
		public Mappings(DataHelper db, bool remapOnly)
		{
			var sql = new SqlSelect(DbSchema.EndpointsMappings);
			sql.AddField(DbSchema.EndpointsMappings.Id);
			sql.AddField(DbSchema.EndpointsMappings.Location);
			sql.AddField(DbSchema.EndpointsMappings.EndpointName);
			sql.AddField(DbSchema.Endpoints.Name);
			sql.AddField(DbSchema.Endpoints.Id);
			sql.AddField(DbSchema.Endpoints.Type);
			sql.Joins.Add(new SqlJoin(DbSchema.Endpoints, DbSchema.Endpoints.Id, DbSchema.EndpointsMappings.EndpointId));
			if (remapOnly)
				sql.Where.Add(DbSchema.EndpointsMappings.Remap, SqlComparisonOperator.Equal, 1);
			sql.Order.Add(new SqlOrder(DbSchema.EndpointsMappings.Id));

			using (var reader = new RowReader(sql, db))
			{
				while (reader.Read())
					Add(new Mapping(reader.GetInt(0), reader.GetNString(1), reader.GetNString(2), reader.GetString(3),
						new EndpointInfo(reader.GetInt(4), (LocationType)reader.GetInt(5))));
			}
		}

		/// <summary>
		/// Returns the first mapping that the location found on the endpoint matches, or null.
		/// </summary>
		public Mapping IsMatch(string location, string endpoint)
		{
			return Find(m => m.IsMatch(location, endpoint));
		}
	}
}
