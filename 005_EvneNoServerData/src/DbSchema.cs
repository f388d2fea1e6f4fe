/*
 * Gathers the server database's table classes into static read-only instances, one for each nested
 * DbTable class, all built when DbSchema is first used. Each class overrides RawTableName with a
 * literal table name. Its constructor sets one string property per column to what GetFieldName
 * returns for that column's literal name. A column is reached through the shared instance, such as
 * DbSchema.Tags.ParentId, so every caller shares the same 31 objects. EndpointsInTags differs: it
 * holds bare constants instead.
 */
namespace EvneNo.Server.Data
{
	public static class DbSchema
	{
		/// <summary>
		/// The static initializer builds these instances in the order listed. If one of the
		/// constructors throws, DbSchema fails to initialize, and every later use of it throws
		/// TypeInitializationException.
		/// </summary>
		public static readonly EndpointsTable Endpoints = new EndpointsTable();
		public static readonly EndpointsIpsTable EndpointsIps = new EndpointsIpsTable();
		public static readonly EndpointsMacsTable EndpointsMacs = new EndpointsMacsTable();
		public static readonly EndpointsMappingsTable EndpointsMappings = new EndpointsMappingsTable();
		public static readonly TagsTable Tags = new TagsTable();
		public static readonly TagsEndpointsTable TagsEndpoints = new TagsEndpointsTable();
		public static readonly UsersTable Users = new UsersTable();
		public static readonly PoliciesTable Policies = new PoliciesTable();
		public static readonly PolicyAssociationsTable PolicyAssociations = new PolicyAssociationsTable();
		public static readonly ClientTasksTable ClientTasks = new ClientTasksTable();
		public static readonly ClientTasksAssociationsTable ClientTasksAssociations = new ClientTasksAssociationsTable();
		public static readonly ServiceJobsTable ServiceJobs = new ServiceJobsTable();
		public static readonly ServiceSchedulesTable ServiceSchedules = new ServiceSchedulesTable();
		public static readonly UploadsTable Uploads = new UploadsTable();
		public static readonly MatchDataUploadsTable MatchDataUploads = new MatchDataUploadsTable();
		public static readonly LogDataUploadsTable LogDataUploads = new LogDataUploadsTable();
		public static readonly MatchTypesTable MatchTypes = new MatchTypesTable();
		public static readonly LocationFileTypesTable LocationFileTypes = new LocationFileTypesTable();
		public static readonly LocationFileTypeMappingsTable LocationFileTypeMappings = new LocationFileTypeMappingsTable();
		public static readonly SearchDetailsTable SearchDetails = new SearchDetailsTable();
		public static readonly MatchLocationsTable MatchLocations = new MatchLocationsTable();
		public static readonly MatchesTable Matches = new MatchesTable();
		public static readonly MatchDataHistoryTable MatchDataHistory = new MatchDataHistoryTable();
		public static readonly MatchDataTable MatchData = new MatchDataTable();
		public static readonly MatchDataImportExcludeTable MatchDataImportExclude = new MatchDataImportExcludeTable();
		public static readonly LogTypesTable LogTypes = new LogTypesTable();
		public static readonly LogDataTable LogData = new LogDataTable();
		public static readonly LogDataImportExcludeTable LogDataImportExclude = new LogDataImportExcludeTable();
		public static readonly VersionInfoTable VersionInfo = new VersionInfoTable();
		public static readonly LatestSoftwareVersionTable LatestSoftwareVersion = new LatestSoftwareVersionTable();
		public static readonly FilterPrimaryKeysTable FilterPrimaryKeys = new FilterPrimaryKeysTable();

		/// <summary>
		/// The alias of func_Data_GetEndpointsForTag's result (TagProcessor) and its column.
		/// </summary>
		public static class EndpointsInTags
		{
			/// <summary>
			/// These are constants rather than values from GetFieldName, so callers get exactly the
			/// strings written here.
			/// </summary>
			public const string Table = "EndpointsInTags";
			public const string EndpointId = "EndpointId";
		}

		/// <summary>
		/// Has the most columns of the endpoint classes: Id and Name, plus RegisteredId,
		/// ClientVersion, Platform, Type, State and LastPoll.
		/// </summary>
		public class EndpointsTable : DbTable
		{
			public override string RawTableName
			{
				// The override returns a literal, so it gives the same answer even when called
				// while the base constructor is still running.
				get { return "Endpoints"; }
			}

			/// <summary>
			/// Each property is set once here and has a private setter, so from outside, the names
			/// on the shared instance cannot change after construction.
			/// </summary>
			public EndpointsTable()
			{
				// The property holds whatever GetFieldName returns for the raw name, which need
				// not be the literal itself.
				Id = GetFieldName("Id");
				Name = GetFieldName("Name");
				RegisteredId = GetFieldName("RegisteredId");
				ClientVersion = GetFieldName("ClientVersion");
				Platform = GetFieldName("Platform");
				Type = GetFieldName("Type");
				State = GetFieldName("State");
				LastPoll = GetFieldName("LastPoll");
			}

			/// <summary>
			/// These strings are column names, not row values; LastPoll, for example, holds the
			/// name of a column, not a time.
			/// </summary>
			public string Id { get; private set; }
			public string Name { get; private set; }
			public string RegisteredId { get; private set; }
			public string ClientVersion { get; private set; }
			public string Platform { get; private set; }
			public string Type { get; private set; }
			public string State { get; private set; }
			public string LastPoll { get; private set; }
		}

		public class EndpointsIpsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "EndpointsIps"; }
			}

			public EndpointsIpsTable()
			{
				Id = GetFieldName("Id");
				EndpointId = GetFieldName("EndpointId");
				Octet1 = GetFieldName("Octet1");
				Octet2 = GetFieldName("Octet2");
				Octet3 = GetFieldName("Octet3");
				Octet4 = GetFieldName("Octet4");
			}

			public string Id { get; private set; }
			public string EndpointId { get; private set; }
			public string Octet1 { get; private set; }
			public string Octet2 { get; private set; }
			public string Octet3 { get; private set; }
			public string Octet4 { get; private set; }
		}

		/// <summary>
		/// Each row has a single Mac column next to Id and EndpointId.
		/// </summary>
		public class EndpointsMacsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "EndpointsMacs"; }
			}

			public EndpointsMacsTable()
			{
				Id = GetFieldName("Id");
				EndpointId = GetFieldName("EndpointId");
				Mac = GetFieldName("Mac");
			}

			public string Id { get; private set; }
			public string EndpointId { get; private set; }
			public string Mac { get; private set; }
		}

		/// <summary>
		/// Pairs a Location and an EndpointName with an EndpointId, and adds a Remap column.
		/// </summary>
		public class EndpointsMappingsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "EndpointsMappings"; }
			}

			public EndpointsMappingsTable()
			{
				Id = GetFieldName("Id");
				Location = GetFieldName("Location");
				EndpointName = GetFieldName("EndpointName");
				EndpointId = GetFieldName("EndpointId");
				Remap = GetFieldName("Remap");
			}

			public string Id { get; private set; }
			public string Location { get; private set; }
			public string EndpointName { get; private set; }
			public string EndpointId { get; private set; }
			public string Remap { get; private set; }
		}

		/// <summary>
		/// Has a ParentId column next to its own Id, and a Query column alongside Type.
		/// </summary>
		public class TagsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "Tags"; }
			}

			public TagsTable()
			{
				Id = GetFieldName("Id");
				ParentId = GetFieldName("ParentId");
				Name = GetFieldName("Name");
				Type = GetFieldName("Type");
				Query = GetFieldName("Query");
			}

			public string Id { get; private set; }
			public string ParentId { get; private set; }
			public string Name { get; private set; }
			public string Type { get; private set; }
			public string Query { get; private set; }
		}

		/// <summary>
		/// Names no Id column. TagId and EndpointId are its only two columns.
		/// </summary>
		public class TagsEndpointsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "TagsEndpoints"; }
			}

			public TagsEndpointsTable()
			{
				TagId = GetFieldName("TagId");
				EndpointId = GetFieldName("EndpointId");
			}

			public string TagId { get; private set; }
			public string EndpointId { get; private set; }
		}

		/// <summary>
		/// Only Id and Name. MatchData and LogData have UserId columns.
		/// </summary>
		public class UsersTable : DbTable
		{
			public override string RawTableName
			{
				get { return "Users"; }
			}

			public UsersTable()
			{
				Id = GetFieldName("Id");
				Name = GetFieldName("Name");
			}

			public string Id { get; private set; }
			public string Name { get; private set; }
		}

		/// <summary>
		/// Beside Id and Name, it adds Definition, Version, Priority and DraftId.
		/// </summary>
		public class PoliciesTable : DbTable
		{
			public override string RawTableName
			{
				get { return "Policies"; }
			}

			public PoliciesTable()
			{
				Id = GetFieldName("Id");
				Name = GetFieldName("Name");
				Definition = GetFieldName("Definition");
				Version = GetFieldName("Version");
				Priority = GetFieldName("Priority");
				DraftId = GetFieldName("DraftId");
			}

			public string Id { get; private set; }
			public string Name { get; private set; }
			public string Definition { get; private set; }
			public string Version { get; private set; }
			public string Priority { get; private set; }
			public string DraftId { get; private set; }
		}

		/// <summary>
		/// Names no Id column. ElementId matches no other class's Id by name, and Type sits next to
		/// it.
		/// </summary>
		public class PolicyAssociationsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "PolicyAssociations"; }
			}

			public PolicyAssociationsTable()
			{
				PolicyId = GetFieldName("PolicyId");
				ElementId = GetFieldName("ElementId");
				Type = GetFieldName("Type");
			}

			public string PolicyId { get; private set; }
			public string ElementId { get; private set; }
			public string Type { get; private set; }
		}

		/// <summary>
		/// Has the same Id, Name and Definition columns that Policies starts with, without its
		/// Version, Priority or DraftId.
		/// </summary>
		public class ClientTasksTable : DbTable
		{
			public override string RawTableName
			{
				get { return "ClientTasks"; }
			}

			public ClientTasksTable()
			{
				Id = GetFieldName("Id");
				Name = GetFieldName("Name");
				Definition = GetFieldName("Definition");
			}

			public string Id { get; private set; }
			public string Name { get; private set; }
			public string Definition { get; private set; }
		}

		/// <summary>
		/// Names no Id column. It pairs ClientTaskId with PolicyId, plus a Type column.
		/// </summary>
		public class ClientTasksAssociationsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "ClientTasksAssociations"; }
			}

			public ClientTasksAssociationsTable()
			{
				ClientTaskId = GetFieldName("ClientTaskId");
				PolicyId = GetFieldName("PolicyId");
				Type = GetFieldName("Type");
			}

			public string ClientTaskId { get; private set; }
			public string PolicyId { get; private set; }
			public string Type { get; private set; }
		}

		/// <summary>
		/// Has a Timestamp, a Type, a Definition and an Info column beside Id.
		/// </summary>
		public class ServiceJobsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "ServiceJobs"; }
			}

			public ServiceJobsTable()
			{
				Id = GetFieldName("Id");
				Timestamp = GetFieldName("Timestamp");
				Type = GetFieldName("Type");
				Definition = GetFieldName("Definition");
				Info = GetFieldName("Info");
			}

			public string Id { get; private set; }
			public string Timestamp { get; private set; }
			public string Type { get; private set; }
			public string Definition { get; private set; }
			public string Info { get; private set; }
		}

		/// <summary>
		/// ServiceJobId shares its name with the ServiceJobs Id it points at. Enabled, StartRun and
		/// LastRun sit beside Definition.
		/// </summary>
		public class ServiceSchedulesTable : DbTable
		{
			public override string RawTableName
			{
				get { return "ServiceSchedules"; }
			}

			public ServiceSchedulesTable()
			{
				Id = GetFieldName("Id");
				ServiceJobId = GetFieldName("ServiceJobId");
				Definition = GetFieldName("Definition");
				Enabled = GetFieldName("Enabled");
				StartRun = GetFieldName("StartRun");
				LastRun = GetFieldName("LastRun");
			}

			public string Id { get; private set; }
			public string ServiceJobId { get; private set; }
			public string Definition { get; private set; }
			public string Enabled { get; private set; }
			public string StartRun { get; private set; }
			public string LastRun { get; private set; }
		}

		/// <summary>
		/// Names its endpoint by an EndpointGuid column, where the other classes here use
		/// EndpointId.
		/// </summary>
		public class UploadsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "Uploads"; }
			}

			public UploadsTable()
			{
				Id = GetFieldName("Id");
				Type = GetFieldName("Type");
				Timestamp = GetFieldName("Timestamp");
				Compressed = GetFieldName("Compressed");
				State = GetFieldName("State");
				EndpointGuid = GetFieldName("EndpointGuid");
			}

			public string Id { get; private set; }
			public string Type { get; private set; }
			public string Timestamp { get; private set; }
			public string Compressed { get; private set; }
			public string State { get; private set; }
			public string EndpointGuid { get; private set; }
		}

		/// <summary>
		/// Only two columns: Id and Key.
		/// </summary>
		public class MatchDataUploadsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "MatchDataUploads"; }
			}

			public MatchDataUploadsTable()
			{
				Id = GetFieldName("Id");
				Key = GetFieldName("Key");
			}

			public string Id { get; private set; }
			public string Key { get; private set; }
		}

		/// <summary>
		/// Names its user and endpoint by the UserName and EndpointName columns rather than by ids,
		/// and adds Flags, Format and Config.
		/// </summary>
		public class LogDataUploadsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "LogDataUploads"; }
			}

			public LogDataUploadsTable()
			{
				Id = GetFieldName("Id");
				UserName = GetFieldName("UserName");
				EndpointName = GetFieldName("EndpointName");
				Flags = GetFieldName("Flags");
				Format = GetFieldName("Format");
				Config = GetFieldName("Config");
			}

			public string Id { get; private set; }
			public string UserName { get; private set; }
			public string EndpointName { get; private set; }
			public string Flags { get; private set; }
			public string Format { get; private set; }
			public string Config { get; private set; }
		}

		/// <summary>
		/// Has the same two columns, Id and Name, as LocationFileTypes and LogTypes.
		/// </summary>
		public class MatchTypesTable : DbTable
		{
			public override string RawTableName
			{
				get { return "MatchTypes"; }
			}

			public MatchTypesTable()
			{
				Id = GetFieldName("Id");
				Name = GetFieldName("Name");
			}

			public string Id { get; private set; }
			public string Name { get; private set; }
		}

		public class LocationFileTypesTable : DbTable
		{
			public override string RawTableName
			{
				get { return "LocationFileTypes"; }
			}

			public LocationFileTypesTable()
			{
				Id = GetFieldName("Id");
				Name = GetFieldName("Name");
			}

			public string Id { get; private set; }
			public string Name { get; private set; }
		}

		/// <summary>
		/// Names no Id column. Name, LocationFileTypeId and Active are its only columns.
		/// </summary>
		public class LocationFileTypeMappingsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "LocationFileTypeMappings"; }
			}

			public LocationFileTypeMappingsTable()
			{
				Name = GetFieldName("Name");
				LocationFileTypeId = GetFieldName("LocationFileTypeId");
				Active = GetFieldName("Active");
			}

			public string Name { get; private set; }
			public string LocationFileTypeId { get; private set; }
			public string Active { get; private set; }
		}

		/// <summary>
		/// A search's start and end are kept in two separate columns beside Id.
		/// </summary>
		public class SearchDetailsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "SearchDetails"; }
			}

			public SearchDetailsTable()
			{
				Id = GetFieldName("Id");
				SearchStart = GetFieldName("SearchStart");
				SearchEnd = GetFieldName("SearchEnd");
			}

			public string Id { get; private set; }
			public string SearchStart { get; private set; }
			public string SearchEnd { get; private set; }
		}

		/// <summary>
		/// Has two endpoint columns, EndpointId and SourceEndpointId, and file details: three
		/// dates, size, owner and attributes.
		/// </summary>
		public class MatchLocationsTable : DbTable
		{
			public override string RawTableName
			{
				get { return "MatchLocations"; }
			}

			public MatchLocationsTable()
			{
				Id = GetFieldName("Id");
				EndpointId = GetFieldName("EndpointId");
				SourceEndpointId = GetFieldName("SourceEndpointId");
				CreateDate = GetFieldName("CreateDate");
				ModifyDate = GetFieldName("ModifyDate");
				AccessDate = GetFieldName("AccessDate");
				FileSize = GetFieldName("FileSize");
				FileOwner = GetFieldName("FileOwner");
				FileAttributes = GetFieldName("FileAttributes");
			}

			public string Id { get; private set; }
			public string EndpointId { get; private set; }
			public string SourceEndpointId { get; private set; }
			public string CreateDate { get; private set; }
			public string ModifyDate { get; private set; }
			public string AccessDate { get; private set; }
			public string FileSize { get; private set; }
			public string FileOwner { get; private set; }
			public string FileAttributes { get; private set; }
		}

		/// <summary>
		/// MatchLocationId sits next to LastCount and LastActionId.
		/// </summary>
		public class MatchesTable : DbTable
		{
			public override string RawTableName
			{
				get { return "Matches"; }
			}

			public MatchesTable()
			{
				Id = GetFieldName("Id");
				MatchLocationId = GetFieldName("MatchLocationId");
				LastCount = GetFieldName("LastCount");
				LastActionId = GetFieldName("LastActionId");
			}

			public string Id { get; private set; }
			public string MatchLocationId { get; private set; }
			public string LastCount { get; private set; }
			public string LastActionId { get; private set; }
		}

		/// <summary>
		/// Timestamp and ActionTime are separate columns, next to MatchId, SearchId and ActionType.
		/// </summary>
		public class MatchDataHistoryTable : DbTable
		{
			public override string RawTableName
			{
				get { return "MatchDataHistory"; }
			}

			public MatchDataHistoryTable()
			{
				Id = GetFieldName("Id");
				MatchId = GetFieldName("MatchId");
				SearchId = GetFieldName("SearchId");
				Timestamp = GetFieldName("Timestamp");
				ActionTime = GetFieldName("ActionTime");
				ActionType = GetFieldName("ActionType");
			}

			public string Id { get; private set; }
			public string MatchId { get; private set; }
			public string SearchId { get; private set; }
			public string Timestamp { get; private set; }
			public string ActionTime { get; private set; }
			public string ActionType { get; private set; }
		}

		/// <summary>
		/// With 13 columns, the most of any class here. It repeats EndpointId, SourceEndpointId and
		/// FileOwner from MatchLocations, and adds UserId and MatchTypeId.
		/// </summary>
		public class MatchDataTable : DbTable
		{
			public override string RawTableName
			{
				get { return "MatchData"; }
			}

			public MatchDataTable()
			{
				Id = GetFieldName("Id");
				Timestamp = GetFieldName("Timestamp");
				Match = GetFieldName("Match");
				MatchTypeId = GetFieldName("MatchTypeId");
				Count = GetFieldName("Count");
				LastActionId = GetFieldName("LastActionId");
				UserId = GetFieldName("UserId");
				EndpointId = GetFieldName("EndpointId");
				SourceEndpointId = GetFieldName("SourceEndpointId");
				Location = GetFieldName("Location");
				LocationType = GetFieldName("LocationType");
				LocationFileTypeId = GetFieldName("LocationFileTypeId");
				FileOwner = GetFieldName("FileOwner");
			}

			public string Id { get; private set; }
			public string Timestamp { get; private set; }
			public string Match { get; private set; }
			public string MatchTypeId { get; private set; }
			public string Count { get; private set; }
			public string LastActionId { get; private set; }
			public string UserId { get; private set; }
			public string EndpointId { get; private set; }
			public string SourceEndpointId { get; private set; }
			public string Location { get; private set; }
			public string LocationType { get; private set; }
			public string LocationFileTypeId { get; private set; }
			public string FileOwner { get; private set; }
		}

		/// <summary>
		/// Names its type column MatchType, where MatchData uses MatchTypeId. It also adds
		/// LocationProcessed.
		/// </summary>
		public class MatchDataImportExcludeTable : DbTable
		{
			public override string RawTableName
			{
				get { return "MatchDataImportExclude"; }
			}

			public MatchDataImportExcludeTable()
			{
				Id = GetFieldName("Id");
				Match = GetFieldName("Match");
				MatchType = GetFieldName("MatchType");
				Location = GetFieldName("Location");
				LocationType = GetFieldName("LocationType");
				LocationProcessed = GetFieldName("LocationProcessed");
			}

			public string Id { get; private set; }
			public string Match { get; private set; }
			public string MatchType { get; private set; }
			public string Location { get; private set; }
			public string LocationType { get; private set; }
			public string LocationProcessed { get; private set; }
		}

		public class LogTypesTable : DbTable
		{
			public override string RawTableName
			{
				get { return "LogTypes"; }
			}

			public LogTypesTable()
			{
				Id = GetFieldName("Id");
				Name = GetFieldName("Name");
			}

			public string Id { get; private set; }
			public string Name { get; private set; }
		}

		/// <summary>
		/// LogTypeId shares its name with the LogTypes Id it points at; EndpointId, UserId and
		/// Message sit beside it.
		/// </summary>
		public class LogDataTable : DbTable
		{
			public override string RawTableName
			{
				get { return "LogData"; }
			}

			public LogDataTable()
			{
				Id = GetFieldName("Id");
				Timestamp = GetFieldName("Timestamp");
				EndpointId = GetFieldName("EndpointId");
				UserId = GetFieldName("UserId");
				LogTypeId = GetFieldName("LogTypeId");
				Message = GetFieldName("Message");
			}

			public string Id { get; private set; }
			public string Timestamp { get; private set; }
			public string EndpointId { get; private set; }
			public string UserId { get; private set; }
			public string LogTypeId { get; private set; }
			public string Message { get; private set; }
		}

		/// <summary>
		/// Only Id and Message.
		/// </summary>
		public class LogDataImportExcludeTable : DbTable
		{
			public override string RawTableName
			{
				get { return "LogDataImportExclude"; }
			}

			public LogDataImportExcludeTable()
			{
				Id = GetFieldName("Id");
				Message = GetFieldName("Message");
			}

			public string Id { get; private set; }
			public string Message { get; private set; }
		}

		/// <summary>
		/// Names no Id column. Version, Date and Initialized are its only columns.
		/// </summary>
		public class VersionInfoTable : DbTable
		{
			public override string RawTableName
			{
				get { return "VersionInfo"; }
			}

			public VersionInfoTable()
			{
				Version = GetFieldName("Version");
				Date = GetFieldName("Date");
				Initialized = GetFieldName("Initialized");
			}

			public string Version { get; private set; }
			public string Date { get; private set; }
			public string Initialized { get; private set; }
		}

		/// <summary>
		/// Names no Id column. It holds four columns: two version values and two file names.
		/// </summary>
		public class LatestSoftwareVersionTable : DbTable
		{
			public override string RawTableName
			{
				get { return "LatestSoftwareVersion"; }
			}

			public LatestSoftwareVersionTable()
			{
				EntVersion = GetFieldName("EntVersion");
				EntVersionDat = GetFieldName("EntVersionDat");
				FileName = GetFieldName("FileName");
				DatName = GetFieldName("DatName");
			}

			public string EntVersion { get; private set; }
			public string EntVersionDat { get; private set; }
			public string FileName { get; private set; }
			public string DatName { get; private set; }
		}

		/// <summary>
		/// Besides Id, its columns are named TableDefinition, PrimaryKeyColumn and DisplayColumn.
		/// </summary>
		public class FilterPrimaryKeysTable : DbTable
		{
			public override string RawTableName
			{
				get { return "FilterPrimaryKeys"; }
			}

			public FilterPrimaryKeysTable()
			{
				Id = GetFieldName("Id");
				TableDefinition = GetFieldName("TableDefinition");
				PrimaryKeyColumn = GetFieldName("PrimaryKeyColumn");
				DisplayColumn = GetFieldName("DisplayColumn");
			}

			public string Id { get; private set; }
			public string TableDefinition { get; private set; }
			public string PrimaryKeyColumn { get; private set; }
			public string DisplayColumn { get; private set; }
		}
	}
}
