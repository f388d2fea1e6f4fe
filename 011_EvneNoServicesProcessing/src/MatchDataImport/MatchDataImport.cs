/*
 * Reads match records from a SQLite import file opened with a key, and attaches each match's
 * location, type name and actions. Initialize must run first: it reads the data version, details
 * and endpoints, prepares the parameterized location and action queries, opens the match reader
 * sorted by location, and loads exclude rules and file type mappings from the server database.
 * Each later GetValues call advances that reader and loads a location only when the location id
 * changes. EndpointInfo and IPInfo track an endpoint's addresses and which of its parts have
 * changed.
 */
using System;
using System.Collections.Generic;
using System.Data;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Services.Processing.MatchDataImport {
	public class IPInfo {
		public IPInfo(int id, string ip) {
			Id = id;
			IP = ip;
		}

		public int Id { get; private set; }
		public string IP { get; private set; }
	}

	public class EndpointInfo {
		/// <summary>
		/// Records which parts of an endpoint were changed through AddLocationType or
		/// EnsureAddress; the values combine as bit flags.
		/// </summary>
		[Flags]
		public enum ModificationFlags {
			Nothing     = 0,
			LocationType = 1,
			IP           = 2,
		}

		public EndpointInfo(int id, LocationType type)
			: this(id, type, false) {
		}

		public EndpointInfo(int id, LocationType type, bool isDefault) {
			Id = id;
			Type = type;
			IsDefault = isDefault;
		}

		public int Id { get; private set; }

		public LocationType Type {
			get; set;
		}

		public ModificationFlags Modified {
			get; private set;
		}

		public bool IsDefault {
			get; set;
		}

		public void AddLocationType(LocationType type) {
			// This method never merges the Online bit into Type; only the remaining bits are
			// compared and added, and Modified is raised only when IsFlagSet reports them as not
			// set.
			type &= ~LocationType.Online;
			if (!EnumUtility.IsFlagSet(Type, type)) {
				Type |= type;
				Modified |= ModificationFlags.LocationType;
			}
		}

		List<IPInfo> ips;
		/// <summary>
		/// Looks up an entry by both id and exact address text, and adds it with the address
		/// trimmed when none is found. The IP flag is raised whenever isNew is true, even if the
		/// entry already existed.
		/// </summary>
		public IPInfo EnsureAddress(int id, string address, bool isNew) {
			if (ips == null) {
				ips = new List<IPInfo>();
			}
			var found = ips.Find(m => m.Id == id && m.IP == address);
			if (found == null) {
				found = new IPInfo(id, address.Trim());
				ips.Add(found);
			}
			if (isNew) {
				Modified |= ModificationFlags.IP;
			}
			return found;
		}

		/// <summary>
		/// Matches on address text alone and ignores the id. Returns null when no address has been
		/// added yet.
		/// </summary>
		public IPInfo HasIPAddress(string address) {
			if (ips == null) {
				return null;
			}
			return ips.Find(m => m.IP.Equals(address));
		}
	}

	class LocationImportData {
		/// <summary>
		/// Bounds, in UTC file-time ticks, on the dates that ConvertDate accepts; values outside
		/// them are dropped to null.
		/// </summary>
		static readonly long MinFileTime;
		static readonly long MaxFileTime;

		static LocationImportData() {
			MinFileTime = new DateTime(1753, 1, 1).ToFileTimeUtc();
			MaxFileTime = new DateTime(9999, 12, 31).ToFileTimeUtc();
		}

		public LocationImportData(int id, int endpointId, string location) {
			Id = id;
			EndpointId = endpointId;
			Location = location;
			FileType = new NameIdPair();
		}

		public int Id {
			get; private set;
		}

		public int EndpointId { get; private set; }

		public string Location { get; private set; }

		public InternalLocationType LocationType {
			get; set;
		}

		public NameIdPair FileType { get; private set; }

		public string Hash { get; set; }

		public DateTime? CreateDate { get; set; }

		public DateTime? ModifyDate { get; set; }

		public DateTime? AccessDate { get; set; }

		public long? FileSize { get; set; }

		public string FileOwner {
			get; set;
		}

		public int? FileAttributes {
			get; set;
		}

		/// <summary>
		/// Renames the file type when the mapper has an entry for its current name; otherwise the
		/// name stays as it is. The name must not be null, since Dictionary lookups reject a null
		/// key, and GetValues ensures this by substituting "Unknown" first.
		/// </summary>
		public void MapFileType(Dictionary<string,string> mapper) {
			string newName;
			if (mapper.TryGetValue(FileType.Name, out newName)) {
				FileType.Name = newName;
			}
		}

		/// <summary>
		/// A null tick count, or one before 1753-01-01 or after the start of 9999-12-31, yields
		/// null. For example, a raw value of 0, which is 1601-01-01, becomes null instead of a
		/// date.
		/// </summary>
		static DateTime? ConvertDate(long? date) {
			if (date == null || date.Value < MinFileTime || date > MaxFileTime) {
				return null;
			}
			return DateTime.FromFileTimeUtc(date.Value);
		}

		public void SetTimes(long? createDate, long? modifyDate, long? accessDate) {
			CreateDate = ConvertDate(createDate);
			ModifyDate = ConvertDate(modifyDate);
			AccessDate = ConvertDate(accessDate);
		}
	}

	class ImportData {
		public ImportData() {
			MatchType = new NameIdPair();
			Actions = new List<ActionImportData>();
		}

		public LocationImportData Location {
			get; set;
		}

		public string Match {
			get; set;
		}

		public NameIdPair MatchType { get; private set; }

		public List<ActionImportData> Actions {
			get; private set;
		}

		public string Hash {
			get; set;
		}

		public int Count {
			get; set;
		}

		/// <summary>
		/// When no action was loaded, a new empty action is returned without being added to
		/// Actions.
		/// </summary>
		public ActionImportData GetFirstAction() {
			return this.Actions.Count > 0 ? this.Actions[0] : new ActionImportData(null, null);
		}
	}

	internal class MatchesDataProcessor : IMatchesDataProcessor,  IDataProcessor<ImportData>, IDisposable {
		/// <summary>
		/// Fallback key used to reopen the file when SQLite reports that it is not a database under
		/// the supplied key.
		/// </summary>
		internal static string DefaultData {
			get {
				return "DEFAULT_DATABASE_KEY_PLACEHOLDER";
			}
		}
		/// <summary>
		/// Builds the lookup from match type id to name, then opens the import file with the
		/// supplied key after trailing NUL characters are removed.
		/// </summary>
		public MatchesDataProcessor(string filePath, string key, DataHelper serverDb) {
			this.serverDb = serverDb;
			identityToMatchTypeName = new Dictionary<int, string>();
			var types = MatchTypeNames.GetInfos();
			foreach (var mt in types) {
				identityToMatchTypeName[mt.MainId] = mt.Name;
			}
			// MatchTypeNames must contain an entry named Unknown, because its id is read here
			// without a null check.
			unknownType.Id = types.Find(i => i.Name == "Unknown").MainId;
			unknownType.Name = "Unknown";

			locationFileTypeMapper = new Dictionary<string, string>();

			db = new SQLiteDataHelper(filePath, key.TrimEnd('\0'));
			try {
				db.Connection.Open();
			} catch (System.Data.SQLite.SQLiteException ex) {
				// If the file is not a database under the supplied key, it is reopened with
				// DefaultData; any other SQLite error is rethrown unchanged.
				if (ex.ResultCode == System.Data.SQLite.SQLiteErrorCode.NotADb) {
					db.Open(filePath, DefaultData);
					db.Connection.Open();
				} else {
					throw;
				}
			}
		}

		/// <summary>
		/// Holds the location of the most recent match row. Initialize seeds it with id
		/// Int32.MinValue, so the first row's location id differs from it and triggers a location
		/// load.
		/// </summary>
		public LocationImportData CurrentLocation {
			get; private set;
		}

		public int DataVersion {
			get; private set;
		}

		/// <summary>
		/// These positions follow the order of the AddField calls on the matching queries in
		/// Initialize, so changing one requires changing the other.
		/// </summary>
		enum MatchesColumnIndex {
			Id = 0,
			LocationId = 1,
			Match = 2,
			MatchType = 3,
			Count = 4,
			Hash = 5
		}

		enum LocationsColumnIndex {
			EndpointId = 0,
			Location = 1,
			CreateDate = 2,
			ModifyDate = 3,
			AccessDate = 4,
			FileSize = 5,
			FileOwner = 6,
			FileAttributes = 7,
			LocationType = 8,
			FileType = 9,
			Hash = 10
		}

		enum ActionsColumnIndex {
			Timestamp = 0,
			Type = 1
		}

		/// <summary>
		/// Must run before GetValues, which relies on the queries, reader, matchers and mapper set
		/// up here. Returns the details and endpoints read from the import file.
		/// </summary>
		public Details Initialize() {
			CurrentLocation = new LocationImportData(Int32.MinValue, -1, null);

			var sqlSelectVersion = new SqlSelect(ImportSchema.DataVersion);
			sqlSelectVersion.Fields.Add(new SqlAggregateField(ImportSchema.DataVersion.Version, SqlAggregateFieldType.Max));
			// DataVersion stays 0 when the query returns no row.
			using (var reader = this.db.CreateReader(sqlSelectVersion)) {
				if (reader.Read()) {
					DataVersion = reader.GetInt(0);
				}
			}

			var sqlSelectDetails = new SqlSelect(ImportSchema.Details);
			sqlSelectDetails.AddField(ImportSchema.Details.Name);
			sqlSelectDetails.AddField(ImportSchema.Details.Value);

			var details = new Dictionary<string, string>();
			using (var reader = this.db.CreateReader(sqlSelectDetails)) {
				var col = 0;
				while (reader.Read()) {
					var name = reader.GetNString(col);
					var value = reader.GetNString(col + 1);
					// Rows with an empty name or value are dropped, and a repeated name keeps the
					// last value read.
					if (!System.String.IsNullOrEmpty(name) && !System.String.IsNullOrEmpty(value)) {
						details[name] = value;
					}
				}
			}

			var newDetails = new Details(details);

			//EndpointId
			var sqlSelectEndpoints = new SqlSelect(ImportSchema.Endpoints);
			sqlSelectEndpoints.AddField(ImportSchema.Endpoints.Id);
			sqlSelectEndpoints.AddField(ImportSchema.Endpoints.Name);
			sqlSelectEndpoints.AddField(ImportSchema.Endpoints.IPAddress);
			sqlSelectEndpoints.AddField(ImportSchema.Endpoints.MacAddress);
			sqlSelectEndpoints.AddField(ImportSchema.Endpoints.ClientVersion);
			sqlSelectEndpoints.AddField(ImportSchema.Endpoints.Platform);
			using (var reader = this.db.CreateReader(sqlSelectEndpoints)) {
				while (reader.Read()) {
					newDetails.Endpoints.Add(new EndpointImportData(
						reader.GetInt(0),
						reader.GetNString(1),
						reader.GetNString(2),
						reader.GetNString(3)
					) {
						ClientVersion = reader.GetNString(4),
						Platform = reader.GetNString(5)
					});
				}
			}

			sqlSelectLocation = new SqlSelect(ImportSchema.Locations);
			sqlSelectLocation.AddField(ImportSchema.Locations.EndpointId);
			sqlSelectLocation.AddField(ImportSchema.Locations.Location);
			sqlSelectLocation.AddField(ImportSchema.Locations.CreateDate);
			sqlSelectLocation.AddField(ImportSchema.Locations.ModifyDate);
			sqlSelectLocation.AddField(ImportSchema.Locations.AccessDate);
			sqlSelectLocation.AddField(ImportSchema.Locations.FileSize);
			sqlSelectLocation.AddField(ImportSchema.Locations.FileOwner);
			sqlSelectLocation.AddField(ImportSchema.Locations.FileAttributes);
			sqlSelectLocation.AddField(ImportSchema.Locations.LocationType);
			sqlSelectLocation.AddField(ImportSchema.Locations.FileType);
			sqlSelectLocation.AddField(ImportSchema.Locations.Hash);
			// The 0 is only an initial value; GetValues sets the real location id on this
			// condition before each location query.
			sqlSelectLocationId = sqlSelectLocation.Where.Add(ImportSchema.Locations.Id, SqlComparisonOperator.Equal, 0);

			this.sqlSelectActions = new SqlSelect(ImportSchema.Actions);
			this.sqlSelectActions.AddField(ImportSchema.Actions.ActionTime);
			this.sqlSelectActions.AddField(ImportSchema.Actions.ActionType);
			// Both hash conditions are parameters that GetValues sets for each match row.
			this.sqlSelectActionsLocationHash = this.sqlSelectActions.Where.Add(ImportSchema.Actions.LocationHash, SqlComparisonOperator.Equal, ValueMode.Parameter, string.Empty);
			this.sqlSelectActionsMatchHash = this.sqlSelectActions.Where.Add(ImportSchema.Actions.MatchHash, SqlComparisonOperator.Equal, ValueMode.Parameter, string.Empty);
			this.sqlSelectActions.Order.Add(new SqlOrder(ImportSchema.Actions.ActionTime, false));

			var sqlSelect = new SqlSelect(ImportSchema.Matches);
			sqlSelect.AddField(ImportSchema.Matches.Id);
			sqlSelect.AddField(ImportSchema.Matches.LocationId);
			sqlSelect.AddField(ImportSchema.Matches.Match);
			sqlSelect.AddField(ImportSchema.Matches.MatchType);
			sqlSelect.AddField(ImportSchema.Matches.Count);
			sqlSelect.AddField(ImportSchema.Matches.Hash);
			// Sorting by location id keeps the rows of one location together, so GetValues loads a
			// location once per run of rows rather than once per match.
			sqlSelect.Order.Add(new SqlOrder(ImportSchema.Matches.LocationId));
			this.db.OpenReader(sqlSelect);

			//load exclude lists into matchers

			this.matchers = new List<ExcludeMatcher>();
			ImportExcludesHandler.EnumerateMatchDataExcludes(this.serverDb, //ids are not used.
				delegate(int id, string match, List<string> matchTypes, string location, List<string> locationTypes, bool locationProcessed) {
					// Only rules with at least one criterion are kept.
					if (match != null || (matchTypes != null && matchTypes.Count > 0) || location != null || (locationTypes != null && locationTypes.Count > 0)) {
						this.matchers.Add(new ExcludeMatcher(
							match, matchTypes,
							location, locationTypes,
							locationProcessed
						));
					}
				}
			);
			// An empty list is replaced by null so that IsExcluded can return false without
			// looping.
			if (this.matchers.Count == 0) {
				this.matchers = null;
			}

			var sqlSelectMapper = new SqlSelect(DbSchema.LocationFileTypeMappings);
			sqlSelectMapper.AddField(DbSchema.LocationFileTypeMappings.Name);
			sqlSelectMapper.AddField(DbSchema.LocationFileTypes.Name);
			sqlSelectMapper.Joins.Add(new SqlJoin(DbSchema.LocationFileTypes, DbSchema.LocationFileTypeMappings.LocationFileTypeId, DbSchema.LocationFileTypes.Id));
			sqlSelectMapper.Where.Add(DbSchema.LocationFileTypeMappings.Active, SqlComparisonOperator.Equal, 1);
			using (var reader = new RowReader(sqlSelectMapper, this.serverDb)) {
				while (reader.Read()) {
					// A source name that is mapped more than once keeps the target read last.
					this.locationFileTypeMapper[reader.GetString(0)] = reader.GetString(1);
				}
			}
			return newDetails;
		}

		/// <summary>
		/// Fills in the name for a known id. An unknown id is replaced, both id and name, by the
		/// Unknown type, so later exclusion checks see "Unknown".
		/// </summary>
		protected void UpdateMatchType(NameIdPair matchType) {
			string tmp;
			if (this.identityToMatchTypeName.TryGetValue(matchType.Id, out tmp)) {
				matchType.Name = tmp;
			} else {
				matchType.Id = this.unknownType.Id;
				matchType.Name = this.unknownType.Name;
			}
		}

		NameIdPair unknownType = new NameIdPair();
		// a location read on a row that is skipped is handed on with the next row returned
		LocationImportData pendingLocation;
		/// <summary>
		/// Advances the match reader by one row. Returns NoData at the end, Skip for rows with type
		/// id -1 or rows that match an exclude rule, and HasData after filling in the match, hash,
		/// count and actions. Location is set only on the first returned row for each loaded
		/// location and is null on later rows of that location.
		/// </summary>
		DataProcessorResult IDataProcessor<ImportData>.GetValues(ref ImportData data) {
			var reader = db.Reader;
			if (!reader.Read()) {
				return DataProcessorResult.NoData;
			}
			//load the location if neeeded
			var newLocId = reader.GetInt((int)MatchesColumnIndex.LocationId);
			// For example, rows with location ids 5, 5 and 7 run one location query for the first
			// row and one for the third; the second row reuses location 5.
			if (newLocId != this.CurrentLocation.Id) {
				this.sqlSelectLocationId.SetValue(newLocId);
				using (var locReader = this.db.CreateReader(this.sqlSelectLocation)) {
					if (!locReader.Read()) {
						// Every match must reference an existing location row.
						throw new DataProcessingException("The location was not found for a match row.");
					}
					var newLocation = new LocationImportData(
						newLocId,
						locReader.GetInt((int)LocationsColumnIndex.EndpointId),
						locReader.GetNString((int)LocationsColumnIndex.Location) //must be here
					);
					//nullables can be null
					newLocation.Hash = locReader.GetNString((int)LocationsColumnIndex.Hash);
					if (String.IsNullOrEmpty(newLocation.Hash)) {
						throw new DataImportException("The location hash was not provided.");
					}
					newLocation.FileType.Name = locReader.GetNString((int)LocationsColumnIndex.FileType);
					if (String.IsNullOrEmpty(newLocation.FileType.Name)) {
						newLocation.FileType.Name = "Unknown";
					}
					newLocation.MapFileType(this.locationFileTypeMapper);

					// A missing location type is stored as 0.
					newLocation.LocationType = (InternalLocationType)(locReader.GetNInt((int)LocationsColumnIndex.LocationType) ?? 0);
					newLocation.SetTimes(locReader.GetNLong((int)LocationsColumnIndex.CreateDate), locReader.GetNLong((int)LocationsColumnIndex.ModifyDate), locReader.GetNLong((int)LocationsColumnIndex.AccessDate));
					newLocation.FileSize = locReader.GetNLong((int)LocationsColumnIndex.FileSize);
					newLocation.FileAttributes = locReader.GetNInt((int)LocationsColumnIndex.FileAttributes);
					newLocation.FileOwner = locReader.GetNString((int)LocationsColumnIndex.FileOwner);
					this.pendingLocation = newLocation;
					this.CurrentLocation = newLocation;
				}
			}

			//see if match is to be excluded
			data.Match = reader.GetString((int)MatchesColumnIndex.Match);
			data.MatchType.Id = reader.GetInt((int)MatchesColumnIndex.MatchType);
			if (data.MatchType.Id == -1) {
				//virtual match/corrupt data
				return DataProcessorResult.Skip;
			}
			UpdateMatchType(data.MatchType);
			// Exclusion is checked before the hash and actions are read, so a skipped row costs no
			// action query.
			if (this.IsExcluded(data, this.CurrentLocation.Location, false)) {
				return DataProcessorResult.Skip;
			}
			data.Hash = reader.GetString((int)MatchesColumnIndex.Hash);
			//now required
			if (String.IsNullOrEmpty(data.Hash)) {
				throw new DataImportException("The match hash was not provided.");
			}
			// A missing count is stored as 0.
			data.Count = reader.GetNInt((int)MatchesColumnIndex.Count) ?? 0;

			// Selects the actions that carry both this location's hash and this match's hash. They
			// are appended to data.Actions, which is not cleared here, so each call needs a fresh
			// or emptied record.
			this.sqlSelectActionsLocationHash.SetValue(this.CurrentLocation.Hash);
			this.sqlSelectActionsMatchHash.SetValue(data.Hash);
			using (var actionsReader = db.CreateReader(sqlSelectActions)) {
				while (actionsReader.Read()) {
					data.Actions.Add(new ActionImportData(
						SQLiteDataHelper.ParseDate(actionsReader.GetNString((int)ActionsColumnIndex.Timestamp)), //must be here
						actionsReader.GetNInt((int)ActionsColumnIndex.Type))
					);
				}
			}

			data.Location = this.pendingLocation;
			this.pendingLocation = null;
			return DataProcessorResult.HasData;
		}

		List<ExcludeMatcher> matchers;
		/// <summary>
		/// A single matching rule is enough to exclude the row. The file type is always taken from
		/// CurrentLocation, not from the location argument.
		/// </summary>
		public bool IsExcluded(ImportData data, string location, bool locProcessed) {
			if (this.matchers == null) {
				return false;
			}
			foreach (var matcher in this.matchers) {
				if (matcher.IsMatch(data.Match, data.MatchType.Name, location, this.CurrentLocation.FileType.Name, locProcessed)) {
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Lazily yields actions selected by null checks on both hashes plus a NOT EXISTS test
		/// against matches that share the action's match hash, ordered by location hash, match hash
		/// and time. The reader stays open until enumeration ends, so enumeration must finish
		/// before Dispose. Both hashes are returned trimmed.
		/// </summary>
		public IEnumerable<ActionFullImportData> GetOrphanedActions() {
			var sql = new SqlSelect(ImportSchema.Actions);
			sql.AddField(ImportSchema.Actions.ActionTime);
			sql.AddField(ImportSchema.Actions.ActionType);
			sql.AddField(ImportSchema.Actions.LocationHash);
			sql.AddField(ImportSchema.Actions.MatchHash);
			var sqlMatches = new SqlSelect(ImportSchema.Matches);
			sqlMatches.AddField(ImportSchema.Matches.Id);
			sqlMatches.Where.Add(ImportSchema.Matches.Hash, SqlComparisonOperator.Equal, ImportSchema.Actions.MatchHash);
			sql.Where.Add(ImportSchema.Actions.MatchHash, SqlComparisonOperator.IsNull);
			sql.Where.Add(ImportSchema.Actions.LocationHash, SqlComparisonOperator.IsNull);
			sql.Where.Add(sqlMatches.ToString(), SqlComparisonOperator.NotExists);
			sql.Order.Add(new SqlOrder(ImportSchema.Actions.LocationHash));
			sql.Order.Add(new SqlOrder(ImportSchema.Actions.MatchHash));
			sql.Order.Add(new SqlOrder(ImportSchema.Actions.ActionTime));
			using (var reader = this.db.CreateReader(sql)) {
				while (reader.Read()) {
					yield return new ActionFullImportData(
						SQLiteDataHelper.ParseDate(reader.GetNString(0)),
						reader.GetNInt(1),
						reader.GetEString(2).Trim(),
						reader.GetEString(3).Trim()
					);
				}
			}
		}

		private DataHelper serverDb;
		private SQLiteDataHelper db;

		private SqlSelect sqlSelectLocation;
		private SqlCondition sqlSelectLocationId;

		private SqlSelect sqlSelectActions;
		private SqlCondition sqlSelectActionsLocationHash;
		private SqlCondition sqlSelectActionsMatchHash;

		/// <summary>
		/// Maps match type ids to names from MatchTypeNames; it is filled once, in the constructor.
		/// </summary>
		private Dictionary<int, string> identityToMatchTypeName;

		/// <summary>
		/// Maps raw file type names from the import file to server type names; it is filled in
		/// Initialize from the active mappings.
		/// </summary>
		private Dictionary<string, string> locationFileTypeMapper;

		/// <summary>
		/// Disposes the import database helper, which holds the match reader opened in Initialize.
		/// </summary>
		public void Dispose() {
			this.db.Dispose();
		}
	}
}
