namespace EvneNo.Services.Processing.MatchDataImport
{
	using EvneNo.Server.Data;
	using EvneNo.Server.Data.SqlBuilder;

	/// <summary>
	/// Endpoint location mapping data.
	/// </summary>
	public class Mapping
	{
		/// <summary>
		/// Initializes a new instance of the Mapping class.
		/// </summary>
		public Mapping(
			int id,
			string location,
			string endpoint,
			string mappedEndpointName,
			EndpointInfo mappedEndpoint)
		{
			Id = id;
			Location = string.IsNullOrEmpty(location) ? null : location;
			Endpoint = string.IsNullOrEmpty(endpoint) ? null : endpoint;
			MappedEndpointName = mappedEndpointName;
			MappedEndpoint = mappedEndpoint;
		}

		/// <summary>
		/// Gets or sets the mapping identifier.
		/// </summary>
		public int Id { get; private set; }

		/// <summary>
		/// Gets or sets the mapping location filter.
		/// </summary>
		/// <remarks>
		/// The value is null if not used.
		/// </remarks>
		public string Location { get; private set; }

		/// <summary>
		/// Gets or sets mapping endpoint filter.
		/// </summary>
		/// <remarks>
		/// The value is null if not used.
		/// </remarks>
		public string Endpoint { get; private set; }

		/// <summary>
		/// Gets the mapped endpoint.
		/// </summary>
		public EndpointInfo MappedEndpoint { get; private set; }

		/// <summary>
		/// Gets the mapped endpoint name.
		/// </summary>
		public string MappedEndpointName { get; private set; }

		/// <summary>
		/// Returns true if the given location matches this mapping.
		/// </summary>
		public bool IsMatch(string location, string endpoint)
		{
			return
				(Endpoint == null || string.Compare(Endpoint, endpoint, true) == 0) &&
				(Location == null || string.Compare(Location, location, true) == 0);
		}

		/// <summary>
		/// Sets remap flag to 0.
		/// </summary>
		public void ClearRemap(DataHelper db)
		{
			var sql = new SqlUpdate(DbSchema.EndpointsMappings.TableName);
			sql.AddField(DbSchema.EndpointsMappings.Remap, 0);
			sql.Where.Add(DbSchema.EndpointsMappings.Id, SqlComparisonOperator.Equal, Id);
			sql.Where.Add(DbSchema.EndpointsMappings.Remap, SqlComparisonOperator.Equal, 1);

			db.ExecuteNonQuery(sql);
		}
	}
}
