namespace EvneNo.Services.Processing.MatchDataImport
{
	using System;

	using EvneNo.Server.Data;

	/// <summary>
	/// Contains schema definitions used by SQLite data store.
	/// </summary>
	internal static class ImportSchema
	{
		/// <summary>
		/// Reference to the Endpoint data table schema.
		/// </summary>
		public static readonly EndpointsDataTable Endpoints = new EndpointsDataTable();

		/// <summary>
		/// Reference to the Location data table schema.
		/// </summary>
		public static readonly LocationsDataTable Locations = new LocationsDataTable();

		/// <summary>
		/// Reference to the Match data table schema.
		/// </summary>
		public static readonly MatchesDataTable Matches = new MatchesDataTable();

		/// <summary>
		/// Reference to the Action data table schema.
		/// </summary>
		public static readonly ActionsDataTable Actions = new ActionsDataTable();
		
		/// <summary>
		/// Reference to the Details data table schema.
		/// </summary>
		public static readonly DetailsDataTable Details = new DetailsDataTable();

		/// <summary>
		/// Reference to the Data Version data table schema.
		/// </summary>
		public static readonly DataVersionDataTable DataVersion = new DataVersionDataTable();

		/// <summary>
		/// Reference to the Log data table schema (log files in the Database format).
		/// </summary>
		public static readonly LogDataTable Log = new LogDataTable();

		/// <summary>
		/// Endpoints data table schema.
		/// </summary>
		public class EndpointsDataTable : DbTable
		{
			/// <summary>
			/// Gets the table name.
			/// </summary>
			public override string RawTableName
			{
				get { return "endpoints"; }
			}

			/// <summary>
			/// Initializes a new instance of the EndpointsDataTable class.
			/// </summary>
			internal EndpointsDataTable()
			{
				Id = GetFieldName("endpointid");
				Name = GetFieldName("endpointname");
				IPAddress = GetFieldName("ipaddress");
				MacAddress = GetFieldName("macaddress");
				ClientVersion = GetFieldName("version");
				Platform = GetFieldName("platform");								
			}

			public string Id { get; private set; }

			public string Name { get; private set; }

			public string IPAddress { get; private set; }

			public string MacAddress { get; private set; }

			public string ClientVersion { get; private set; }

			public string Platform { get; private set; }
		}

		/// <summary>
		/// Locations data table schema.
		/// </summary>
		public class LocationsDataTable : DbTable
		{
			/// <summary>
			/// Gets the table name.
			/// </summary>
			public override string RawTableName
			{
				get { return "locations"; }
			}

			/// <summary>
			/// Initializes a new instance of the LocationsDataTable class.
			/// </summary>
			internal LocationsDataTable()
			{
				Id = GetFieldName("locationid");
				EndpointId = GetFieldName("endpointid");
				Location = GetFieldName("location");
				CreateDate = GetFieldName("createdate");
				ModifyDate = GetFieldName("modifydate");
				AccessDate = GetFieldName("accessdate");
				FileSize = GetFieldName("filesize");
				FileOwner = GetFieldName("fileowner");
				FileAttributes = GetFieldName("fileattributes");
				LocationType = GetFieldName("internaltype");
				FileType = GetFieldName("filetype");
				Hash = GetFieldName("locationdistinctid");
			}

			public string Id { get; private set; }
			public string EndpointId { get; private set; }
			public string Location { get; private set; }
			public string CreateDate { get; private set; }
			public string ModifyDate { get; private set; }
			public string AccessDate { get; private set; }
			public string FileSize { get; private set; }
			public string FileOwner { get; private set; }
			public string FileAttributes { get; private set; }
			public string LocationType { get; private set; }
			public string FileType { get; private set; }
			public string Hash { get; private set; }
		}

		/// <summary>
		/// Matches data table schema.
		/// </summary>
		public class MatchesDataTable : DbTable
		{
			/// <summary>
			/// Initializes a new instance of the MatchesDataTable class.
			/// </summary>
			internal MatchesDataTable()
			{
				Id = GetFieldName("matchid");
				LocationId = GetFieldName("locationid");
				Match = GetFieldName("match");
				MatchType = GetFieldName("identitytype");
				Count = GetFieldName("instances");
				Hash = GetFieldName("matchdistinctid");
			}
			/// <summary>
			/// Gets the table name.
			/// </summary>
			public override string RawTableName
			{
				get { return "matches"; }
			}

			public string Id { get; private set; }
			public string LocationId { get; private set; }
			public string Match { get; private set; }
			public string MatchType { get; private set; }
			public string Count { get; private set; }
			public string Hash { get; private set; }
		}

		/// <summary>
		/// Actions data table schema.
		/// </summary>
		public class ActionsDataTable : DbTable
		{
			/// <summary>
			/// Gets the table name.
			/// </summary>
			public override string RawTableName
			{
				get { return "actions"; }
			}

			/// <summary>
			/// Initializes a new instance of the ActionsDataTable class.
			/// </summary>
			internal ActionsDataTable()
			{
				LocationHash = GetFieldName("locationdistinctid");
				MatchHash = GetFieldName("matchdistinctid");
				ActionTime = GetFieldName("actiontime");
				ActionType = GetFieldName("actiontype");				
			}

			public string LocationHash { get; private set; }

			public string MatchHash { get; private set; }

			public string ActionTime { get; private set; }

			public string ActionType { get; private set; }
		}

		/// <summary>
		/// Details data table schema.
		/// </summary>
		public class DetailsDataTable : DbTable
		{
			/// <summary>
			/// Gets the table name.
			/// </summary>
			public override string RawTableName
			{
				get { return "searchdetails"; }
			}

			/// <summary>
			/// Initializes a new instance of the DetailsDataTable class.
			/// </summary>
			internal DetailsDataTable()
			{
				Name = GetFieldName("name");
				Value = GetFieldName("value");
			}

			public string Name { get; private set; }

			public string Value { get; private set; }
		}

		/// <summary>
		/// Data version data table schema.
		/// </summary>
		public class DataVersionDataTable : DbTable
		{
			/// <summary>
			/// Gets the table name.
			/// </summary>
			public override string RawTableName
			{
				get { return "dataver"; }
			}

			/// <summary>
			/// Initializes a new instance of the DataVersionDataTable class.
			/// </summary>
			internal DataVersionDataTable()
			{
				Version = GetFieldName("Version");
			}

			public string Version { get; private set; }
		}

		/// <summary>
		/// Log data table schema.
		/// </summary>
		public class LogDataTable : DbTable
		{
			/// <summary>
			/// Gets the table name.
			/// </summary>
			public override string RawTableName
			{
				get { return "log"; }
			}

			/// <summary>
			/// Initializes a new instance of the LogDataTable class.
			/// </summary>
			internal LogDataTable()
			{
				Timestamp = GetFieldName("timestamp");
				LogType = GetFieldName("logtype");
				Message = GetFieldName("message");
			}

			public string Timestamp { get; private set; }

			public string LogType { get; private set; }

			public string Message { get; private set; }
		}
	}
}
