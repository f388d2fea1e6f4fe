/*
 * Imports decrypted match data into the database through stored procedures, one match per Insert
 * call. Initialize decrypts the upload's pass phrase, opens the matches processor, records the
 * search and user, and caches the listed endpoints. Each Insert either resolves a new location
 * (found, updated or inserted, possibly remapped or reprocessed) or reuses currentLocationId for
 * matches without one, then stores the match and its actions. Location actions collect in
 * actionsToApply and are flushed per location; BeforeComplete writes back changed endpoints and
 * replays orphaned actions in batched transactions.
 */
using EvneNo.Server.Data;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Server.Data.Tags;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;

namespace EvneNo.Services.Processing.MatchDataImport
{
    internal class MatchDataImporter: DataImporter<IMatchesDataProcessor, ImportData>
    {
        #region Fields

        private const string SpInsertSearchDetails = "Import_InsertSearchDetails";
        private const string SpFindMatchData = "Import_FindMatchData";
        private const string SpFindMatch = "Import_FindMatch";
        private const string SpUpdateMatchLocation = "Import_UpdateMatchLocation";
        private const string SpUpdateMatch = "Import_UpdateMatch";
        private const string SpInsertMatchData = "Import_InsertMatchData";
        private const string SpInsertMatch = "Import_InsertMatch";
        private const string SpInsertMatchDataHistory = "Import_InsertMatchDataHistory";
        private const string SpUpdateActionsForLocation = "Import_UpdateActionsForLocation";
        private const string SpRemoveEndpointIPs = "Import_RemoveIPs";
        private const string SpEnsureEndpointByIP = "Import_EnsureEndpointByIP";
        private const string SpEnsureEndpointIP = "Import_EnsureEndpointIP";
        private const string SpEnsureEndpointMac = "Import_EnsureEndpointMac";

        private IUploadConfig config;
        /// <summary>
        /// A single timestamp for the whole run, taken at construction and passed to every insert
        /// and update.
        /// </summary>
        private DateTime timeStamp;
        /// <summary>
        /// Id of the search-details row inserted in Initialize; every match, action and history
        /// call is tagged with it.
        /// </summary>
        private int searchId;
        private int userId;
        /// <summary>
        /// Location row id of the latest match. Insert sets it when a location is found or inserted
        /// and clears it when none is found. It is reused by matches that arrive without a location
        /// and by orphaned actions.
        /// </summary>
        private int? currentLocationId;
        /// <summary>
        /// Location actions waiting to be written for currentLocationId.
        /// </summary>
        private ActionsDictionary actionsToApply;
        /// <summary>
        /// Created only for data versions below 5. When present, Insert overwrites the supplied
        /// location and match hashes with recomputed ones.
        /// </summary>
        private HashUpdater hashUpdater;
        private Mappings mappings;
        private NameToIdMap locationFileTypesMap;

        /// <summary>
        /// Endpoint caches: by name, compared case-insensitively in the current culture; by the id
        /// used in the import data; and a list of every cached endpoint, unnamed ones included.
        /// </summary>
        private Dictionary<string, EndpointInfo> namesToEndpoints = new Dictionary<string, EndpointInfo>( StringComparer.CurrentCultureIgnoreCase );
        private Dictionary<int, EndpointInfo> importIdToEndpoints = new Dictionary<int, EndpointInfo>();
        private List<EndpointInfo> endpoints = new List<EndpointInfo>();

        #endregion

        #region Constructor

        public MatchDataImporter( IUploadConfig config, IServiceProcessor processor, Guid? endpointGuid ) : base( processor, endpointGuid )
        {
            this.config = config;
            timeStamp = DateTime.Now;
        }

        #endregion

        #region Creation

        /// <summary>
        /// Turns the upload's stored key into the pass phrase. A missing row throws, a NULL key
        /// selects MatchesDataProcessor.DefaultData, and a non-binary value throws.
        /// </summary>
        protected virtual IMatchesDataProcessor CreateProcessor()
        {
            string passPhrase;
            var sqlKey = new SqlSelect( DbSchema.MatchDataUploads );
            sqlKey.AddField( DbSchema.MatchDataUploads.Key );
            sqlKey.Where.Add( DbSchema.MatchDataUploads.Id, SqlComparisonOperator.Equals, config.Id.ToString() );
            using( var reader = new RowReader( sqlKey, CommandBehavior.SingleRow, CurrentDb ) )
            {
                if( !reader.Read() )
                    throw new DataImportException( "The associated record was not found in MatchDataUploads table." );
                if( reader.IsNull( 0 ) )
                    passPhrase = MatchesDataProcessor.DefaultData;
                else
                {
                    var encBytes = reader.Reader.GetValue( 0 ) as byte[];
                    if( encBytes == null )
                    {
                        throw new ApplicationException( "The key column in the MatchDataUploads table was not of the expected type." );
                    }

                    // The private key is Base64 of a UTF-8 RSA key XML string, loaded into a
                    // provider that uses the machine key store.
                    var bytes = Convert.FromBase64String( DataHelper.RSAPrivateKey );
                    var data = Encoding.UTF8.GetString( bytes );

                    CspParameters ccp = new CspParameters();
                    ccp.Flags = CspProviderFlags.UseMachineKeyStore;
                    RSACryptoServiceProvider rsa = new RSACryptoServiceProvider( 1024, ccp );
                    rsa.FromXmlString( data );

                    // Reverses the stored ciphertext in place, then decrypts with PKCS#1 v1.5
                    // padding (false disables OAEP); the plaintext is read as UTF-16.
                    Array.Reverse( encBytes );
                    var decryptedBytes = rsa.Decrypt( encBytes, false );

                    passPhrase = Encoding.Unicode.GetString( decryptedBytes );
                }
            }

            return new MatchesDataProcessor( config.FilePath, passPhrase, CurrentDb );
        }

        /// <summary>
        /// Must run before any Insert, since it sets searchId, userId, the endpoint caches,
        /// locationFileTypesMap, actionsToApply and, for old data, hashUpdater.
        /// </summary>
        protected override IMatchesDataProcessor Initialize()
        {
            mappings = new Mappings( CurrentDb, false );
            MatchTypeNames.GetRegenerator()( CurrentDb );

            var processor = CreateProcessor();
            var details = processor.Initialize();
            var searchDetails = details.SearchDetails;

            searchId = CurrentDb.ExecuteStoredProcedureIntScalar( SpInsertSearchDetails, searchDetails.SearchStart, searchDetails.SearchEnd, searchDetails.TaskId,
                searchDetails.LocationsCount, searchDetails.MatchLocationsCount, searchDetails.MatchesCount, searchDetails.SecureSkippedCount );
            userId = EnsureUser( searchDetails.UserName );

            foreach( var endpointData in details.Endpoints )
            {
                // An endpoint marked default becomes the default endpoint only when the search
                // does not set IgnoreGUID.
                var endpoint = EnsureAndCacheEndpoint( endpointData.Name, endpointData.ClientVersion, endpointData.Platform, endpointData.IsDefault && !details.SearchDetails.IgnoreGUID );
                importIdToEndpoints[endpointData.Id] = endpoint;

                // Stored IPs are cleared only when at least one address is listed, so an empty
                // list keeps the existing ones.
                if( endpointData.IPAddress.Count > 0 )
                    CurrentDb.ExecuteStoredProcedure( SpRemoveEndpointIPs, endpoint.Id );

                foreach( var ip in endpointData.IPAddress )
                {
                    var ipBytes = ConversionHelper.ParseIPAddress( ip );
                    // Only addresses that parse to four bytes are stored; others are skipped,
                    // while a missing result row throws.
                    if( ipBytes != null && ipBytes.Length == 4 )
                    {
                        using( var reader = new RowReader( SpEnsureEndpointIP, CommandBehavior.SingleRow, CurrentDb, endpoint.Id, ipBytes[0], ipBytes[1], ipBytes[2], ipBytes[3] ) )
                        {
                            if( !reader.Read() )
                                throw new DataProcessingException( "The endpoint IP could not be ensured." );
                            endpoint.EnsureAddress( reader.GetInt( 0 ), ip, reader.GetBool( 1 ) );
                        }
                    }
                }

                foreach( var mac in endpointData.MacAddress )
                {
                    var macBytes = ConversionHelper.ParseMacAddress( mac );
                    if( macBytes != null )
                        CurrentDb.ExecuteStoredProcedure( SpEnsureEndpointMac, endpoint.Id, macBytes );
                }
            }

            locationFileTypesMap = new NameToIdMap( DbSchema.LocationFileTypes, CurrentDb );
            actionsToApply = new ActionsDictionary();

            if( processor.DataVersion < 5 )
                hashUpdater = new HashUpdater();

            return processor;
        }

        #endregion

        #region Endpoints

        /// <summary>
        /// Returns the endpoint cached under this name, or ensures it in the database and caches
        /// it. A later call with useGuid true promotes a cached endpoint to default, but no call
        /// demotes it.
        /// </summary>
        public EndpointInfo EnsureAndCacheEndpoint( string name, string clientVersion, string platform, bool useGuid )
        {
            EndpointInfo info;
            if( !namesToEndpoints.TryGetValue( name, out info ) )
            {
                var result = EnsureEndpoint( name, clientVersion, platform, useGuid );
                info = new EndpointInfo( result.First, result.Second, useGuid );
                AddNewEndpoint( name, info );
            }
            else if( useGuid && !info.IsDefault )
                info.IsDefault = true;

            return info;
        }

        /// <summary>
        /// Every endpoint goes into the list, but only named ones go into the name cache. Unnamed
        /// endpoints are therefore found by id, not by name.
        /// </summary>
        private void AddNewEndpoint( string name, EndpointInfo info )
        {
            endpoints.Add( info );
            if( !string.IsNullOrEmpty( name ) )
                namesToEndpoints[name] = info;
        }

        private EndpointInfo FindEndpoint( int id )
        {
            return endpoints.Find( e => e.Id == id );
        }

        /// <summary>
        /// Resolves an IP string to an address and its endpoint, first by searching the cached
        /// endpoints linearly, then through the database. A string that does not parse as an IP is
        /// treated as an endpoint name and returns a null address.
        /// </summary>
        public IPInfo EnsureAndCacheEndpointByIP( string ip, out EndpointInfo info )
        {
            foreach( var endpoint in endpoints )
            {
                var address = endpoint.HasIPAddress( ip );
                if( address != null )
                {
                    info = endpoint;
                    return address;
                }
            }

            var ipBytes = ConversionHelper.ParseIPAddress( ip );
            if( ipBytes == null )
            {
                info = EnsureAndCacheEndpoint( ip, null, null, false );
                return null;
            }

            // The result columns are endpoint id, name, location type, address id and a flag for
            // EnsureAddress. An endpoint already cached under that id is reused, so each id keeps
            // one EndpointInfo.
            using( var reader = new RowReader( SpEnsureEndpointByIP, CommandBehavior.SingleRow, CurrentDb, ipBytes[0], ipBytes[1], ipBytes[2], ipBytes[3] ) )
            {
                if( !reader.Read() )
                    throw new DataProcessingException( "The endpoint could not be created." );

                var endpointId = reader.GetInt( 0 );
                info = FindEndpoint( endpointId );
                if( info == null )
                {
                    var name = reader.GetString( 1 );
                    info = new EndpointInfo( endpointId, (LocationType)reader.GetInt( 2 ) );
                    AddNewEndpoint( name, info );
                }

                return info.EnsureAddress( reader.GetInt( 3 ), ip, reader.GetBool( 4 ) );
            }
        }

        public EndpointInfo MapEndpoint( string locationKey, EndpointInfo endpoint )
        {
            return MapEndpoint( locationKey, endpoint.Id );
        }

        /// <summary>
        /// Requires an endpoint cached under a name with this id; First throws when there is none.
        /// </summary>
        private EndpointInfo MapEndpoint( string locationKey, int endpointId )
        {
            return MapEndpoint( locationKey, namesToEndpoints.First( pair => pair.Value.Id == endpointId ).Key );
        }

        /// <summary>
        /// Returns null unless the mappings send this location key and endpoint name to another
        /// endpoint. If they do, the cached EndpointInfo with that id is preferred; otherwise the
        /// mapping's own object is cached under its name.
        /// </summary>
        private EndpointInfo MapEndpoint( string locationKey, string endpoint )
        {
            var mapping = mappings.IsMatch( locationKey, endpoint );
            if( mapping != null )
            {
                var info = FindEndpoint( mapping.MappedEndpoint.Id );
                if( info == null )
                {
                    info = mapping.MappedEndpoint;
                    AddNewEndpoint( mapping.MappedEndpointName, info );
                }
                return info;
            }
            return null;
        }

        #endregion

        #region Import

        /// <summary>
        /// Returns false when exclusion rules skip the match. The first action is sent with the
        /// match insert or update, and later actions are sent as separate updates. All non-match
        /// actions are then queued for the location.
        /// </summary>
        protected override bool Insert( ImportData data )
        {
            var location = CurrentProcessor.CurrentLocation;
            var endpoint = importIdToEndpoints[location.EndpointId];
            ProcessLocationResult processResult = null;
            // after an excluded match that began a new location, the next match of its file comes without the location
            if( data.Location == null && !currentLocationId.HasValue )
                data.Location = location;

            if( hashUpdater != null )
            {
                if( data.Location != null )
                {
                    // For old data the location is processed first, so the hash covers the
                    // rewritten name when there is one. The processResult is reused below instead
                    // of processing again.
                    processResult = LocationProcessor.Process( location.Location, location.LocationType, endpoint, this );
                    hashUpdater.LocationValueForHash = processResult.NewLocation ?? location.Location;
                    // Appends the type's integer as text, so a location value C:\a with a type
                    // value of 2 is hashed as C:\a2.
                    hashUpdater.LocationValueForHash += (int)location.LocationType;
                    location.Hash = hashUpdater.CalculateLocationHash();
                }
                // The location value stays set after this, so later matches that arrive without a
                // location hash against it.
                data.Hash = hashUpdater.CalculateMatchHash( data.MatchType.Id.ToString() + data.Match );
            }

            int? matchId = null;

            if( data.Location != null )
            {
                // Flushes queued actions to the previous location before currentLocationId is
                // replaced.
                ApplyActions();
                int? newType = null;
                int? newEndpointId = null;
                int? hostNameAsIPId = null;
                var locationName = location.Location;
                var locationChanged = false;

                // Finds the location and match by hash for this endpoint. The columns are location
                // id, optional match id, stored type and, for network locations, a mapping key.
                using( var reader = new RowReader( SpFindMatchData, CommandBehavior.SingleRow, CurrentDb, location.Hash, data.Hash, endpoint.Id, endpoint.IsDefault,
                    (int)LocationType.NetworkHost, (int)LocationType.NetworkShare ) )
                {
                    if( reader.Read() )
                    {
                        currentLocationId = reader.GetInt( 0 );
                        matchId = reader.GetNInt( 1 );
                        var storedType = (LocationType)reader.GetInt( 2 );
                        bool isLocal;

                        // For the default endpoint, a location not yet Processed goes through
                        // LocationProcessor, which may supply a new name, type, endpoint and host.
                        // A location that is Processed but not Mapped is checked against the
                        // mappings instead.
                        if( endpoint.IsDefault )
                        {
                            if( !EnumUtility.IsFlagSet( storedType, LocationType.Processed ) )
                            {
                                // Nothing more is read from the row in this branch, so the reader
                                // is closed before processing.
                                reader.Dispose();
                                if( processResult == null )
                                    processResult = LocationProcessor.Process( locationName, location.LocationType, endpoint, this );
                                newEndpointId = processResult.EndpointId;
                                newType = (int)processResult.Type;
                                if( !string.IsNullOrEmpty( processResult.NewLocation ) )
                                    locationName = processResult.NewLocation;
                                // True for any non-null NewLocation, including an empty one, which
                                // leaves locationName unchanged.
                                locationChanged = processResult.NewLocation != null;
                                if( processResult.HostNameAsIP != null )
                                    hostNameAsIPId = processResult.HostNameAsIP.Id;
                            }
                            else if( !EnumUtility.IsFlagSet( storedType, LocationType.Mapped ) )
                            {
                                string locationKey;
                                // Network hosts and shares are mapped by the key from the row;
                                // other locations are mapped by their own name.
                                if( EnumUtility.IsAnyFlagSet( storedType, LocationType.NetworkHost | LocationType.NetworkShare ) )
                                    locationKey = reader.GetNString( 3 );
                                else
                                    locationKey = location.Location;

                                var mappedEndpoint = MapEndpoint( locationKey, endpoint );
                                if( mappedEndpoint != null )
                                {
                                    newEndpointId = mappedEndpoint.Id;
                                    // Setting Mapped stops this branch from mapping the location
                                    // again later. BeforeComplete writes back the types of
                                    // endpoints that are flagged as modified.
                                    newType = (int)( storedType | LocationType.Mapped );
                                    mappedEndpoint.AddLocationType( storedType );
                                }
                            }
                            // Default-endpoint locations always count as local; other locations
                            // count as local only once they are Processed.
                            isLocal = true;
                        }
                        else
                            isLocal = EnumUtility.IsFlagSet( storedType, LocationType.Processed );

                        // An excluded match returns with currentLocationId already set to the
                        // found location.
                        if( CurrentProcessor.IsExcluded( data, locationName, isLocal ) )
                            return false;
                    }
                    else
                        currentLocationId = null;
                }

                if( currentLocationId.HasValue )
                {
                    // newEndpointId, newType and hostNameAsIPId stay null unless processing or
                    // mapping produced them, and the name is sent only when it changed.
                    CurrentDb.ExecuteStoredProcedure( SpUpdateMatchLocation, currentLocationId, location.CreateDate, location.ModifyDate, location.AccessDate,
                        location.FileSize, location.FileOwner, location.FileAttributes, newEndpointId, newType, locationChanged ? locationName : null, hostNameAsIPId );

                    if( matchId.HasValue )
                    {
                        var firstAction = data.GetFirstAction();
                        // The first action is sent with true; the loop below sends later actions
                        // with false.
                        CurrentDb.ExecuteStoredProcedure( SpUpdateMatch, matchId, data.Count, timeStamp, firstAction.Timestamp, firstAction.Type, searchId, true );
                    }
                }
                else
                {
                    bool isLocalLocation;
                    int endpointId;
                    LocationType locationType;
                    int? hostId;

                    // A new default-endpoint location is processed, reusing any processResult from
                    // the hash step. For other endpoints the location keeps their id, gets a
                    // mapped type and is never local.
                    if( endpoint.IsDefault )
                    {
                        if( processResult == null )
                            processResult = LocationProcessor.Process( locationName, location.LocationType, endpoint, this );
                        if( !string.IsNullOrEmpty( processResult.NewLocation ) )
                            locationName = processResult.NewLocation;
                        isLocalLocation = EnumUtility.IsAnyFlagSet( processResult.Type, LocationType.Processed );
                        endpointId = processResult.EndpointId;
                        locationType = processResult.Type;
                        hostId = processResult.HostNameAsIP != null ? processResult.HostNameAsIP.Id : (int?)null;
                    }
                    else
                    {
                        isLocalLocation = false;
                        endpointId = endpoint.Id;
                        locationType = LocationProcessor.MapInternalLocationType( data.Location.LocationType );
                        hostId = null;
                    }

                    // The check comes before any insert, so an excluded new location leaves no row
                    // and currentLocationId stays null.
                    if( CurrentProcessor.IsExcluded( data, locationName, isLocalLocation ) )
                        return false;

                    data.Location.FileType.UpdateId( locationFileTypesMap );
                    var firstAction = data.GetFirstAction();

                    using( var reader = new RowReader( SpInsertMatchData, CommandBehavior.SingleRow, CurrentDb, timeStamp, userId, endpointId, endpoint.Id, hostId,
                        locationName, (int)locationType, data.Location.FileType.Id, data.Location.Hash, location.CreateDate, location.ModifyDate, location.AccessDate,
                        location.FileSize, location.FileOwner, location.FileAttributes, data.Match, data.MatchType.Id, data.Count, data.Hash,
                        DataHelper.SqlServerPassPhrase, firstAction.Timestamp, firstAction.Type, searchId ) )
                    {
                        if( !reader.Read() )
                            throw new ApplicationException( "The data rows could not be imported." );
                        currentLocationId = reader.GetInt( 0 );
                        matchId = reader.GetInt( 1 );
                    }
                }
            }
            else if( currentLocationId.HasValue )
            {
                // A match without a location is looked up by hash in the current location. On a
                // miss matchId stays null, so the match is inserted below.
                matchId = CurrentDb.ExecuteStoredProcedureNIntScalar( SpFindMatch, data.Hash, currentLocationId );
                if( matchId.HasValue )
                {
                    var firstAction = data.GetFirstAction();
                    CurrentDb.ExecuteStoredProcedure( SpUpdateMatch, matchId, data.Count, timeStamp, firstAction.Timestamp, firstAction.Type, searchId, true );
                }
            }
            else
                throw new ApplicationException( "The location ID is not set." );

            if( !currentLocationId.HasValue )
                throw new ApplicationException( "Location ID is not known." );

            if( !matchId.HasValue )
            {
                var firstAction = data.GetFirstAction();
                matchId = CurrentDb.ExecuteStoredProcedureIntScalar( SpInsertMatch, currentLocationId, timeStamp, data.Match, data.MatchType.Id, data.Count, data.Hash,
                    DataHelper.SqlServerPassPhrase, firstAction.Timestamp, firstAction.Type, searchId );
            }

            // Index 0 was already written with the match insert or update.
            for( int i = 1; i < data.Actions.Count; i++ )
            {
                var action = data.Actions[i];
                CurrentDb.ExecuteStoredProcedure( SpUpdateMatch, matchId, data.Count, timeStamp, action.Timestamp, action.Type, searchId, false );
            }

            // ActionsDictionary.Add drops match actions and keeps one entry per action type.
            foreach( var action in data.Actions )
                actionsToApply.Add( action );

            return true;
        }

        private void ApplyActions()
        {
            if( currentLocationId.HasValue )
                ApplyActions( currentLocationId.Value );
        }

        private void ApplyActions( int id )
        {
            actionsToApply.Apply( this, id );
        }

        /// <summary>
        /// Runs after all matches. It persists endpoint types changed in the run and refreshes IP
        /// tags of endpoints with changed addresses. It then flushes pending actions and, unless
        /// the service is stopping, replays orphaned actions.
        /// </summary>
        protected override void BeforeComplete()
        {
            var modifiedEndpoints = endpoints.Where( e => EnumUtility.IsFlagSet( e.Modified, EndpointInfo.ModificationFlags.LocationType ) );

            if( modifiedEndpoints.Count() > 0 )
            {
                var update = new SqlUpdate( DbSchema.Endpoints );
                // One update is reused for every endpoint by resetting its value and condition,
                // and each execution must affect exactly one row.
                var typeField = update.AddField( DbSchema.Endpoints.Type, 0 );
                var idCondition = update.Where.Add( DbSchema.Endpoints.Id, SqlComparisonOperator.Equals, 0 );

                foreach( var endpoint in modifiedEndpoints )
                {
                    typeField.Value = (int)endpoint.Type;
                    idCondition.SetValue( endpoint.Id );
                    if( CurrentDb.ExecuteNonQuery( update ) != 1 )
                        throw new DataProcessingException( "The endpoint row was not properly updated." );
                }
            }

            modifiedEndpoints = endpoints.Where( e => EnumUtility.IsFlagSet( e.Modified, EndpointInfo.ModificationFlags.IP ) );

            if( modifiedEndpoints.Count() > 0 )
            {
                var tagProcessor = new TagProcessor( CurrentDb );
                foreach( var endpoint in modifiedEndpoints )
                    tagProcessor.UpdateEndpointInIPTags( endpoint.Id );
            }

            ApplyActions();

            if( ServiceProcessor.IsStop )
                return;

            int count = 0;
            // Orphaned actions are recorded against the first default endpoint, or null when none
            // is cached.
            var defaultEndpoint = endpoints.FirstOrDefault( e => e.IsDefault );
            int? defaultEndpointId = defaultEndpoint == null ? (int?)null : defaultEndpoint.Id;

            foreach( var action in CurrentProcessor.GetOrphanedActions() )
            {
                // Transactions open lazily, so a stop request is honored only between batches;
                // actions already queued are still written before returning.
                if( CurrentDb.Transaction == null )
                {
                    if( ServiceProcessor.IsStop )
                    {
                        if( actionsToApply.Count > 0 )
                        {
                            CurrentDb.BeginTransaction();
                            ApplyActions();
                        }
                        return;
                    }
                    CurrentDb.BeginTransaction();
                }

                // Returns the owning location id, or null, in which case the action is not queued.
                var locationId = CurrentDb.ExecuteStoredProcedureNIntScalar( SpInsertMatchDataHistory, timeStamp, action.Timestamp, action.Type,
                    action.LocationHash, action.MatchHash, defaultEndpointId, searchId );

                if( locationId.HasValue )
                {
                    // Actions are grouped per location, so the queue is flushed before switching
                    // location.
                    if( currentLocationId != locationId )
                    {
                        ApplyActions();
                        currentLocationId = locationId.Value;
                    }

                    actionsToApply.Add( action );

                    // The batch commits when count reaches 5001, and the next action opens a new
                    // transaction.
                    if( ++count > 5000 )
                    {
                        CurrentDb.CommitTransaction();
                        count = 0;
                    }
                }
            }

            // Remaining actions are written inside a transaction, and one is opened if the last
            // batch was committed.
            if( actionsToApply.Count > 0 )
            {
                if( CurrentDb.Transaction == null )
                    CurrentDb.BeginTransaction();
                ApplyActions();
            }
        }

        #endregion

        #region Helper Classes

        /// <summary>
        /// Keys pending location actions by type and ignores match actions. A repeated type keeps
        /// the stored action and raises its timestamp to the later one: 10:00 then 11:00 leaves
        /// 11:00. A null stored timestamp stays null, because comparing with null is false.
        /// </summary>
        private class ActionsDictionary : Dictionary<int, ActionImportData>
        {
            public void Add( ActionImportData action )
            {
                if( action.IsMatchAction )
                    return;
                ActionImportData localAction;

                if( TryGetValue( action.Type, out localAction ) )
                {
                    if( localAction.Timestamp < action.Timestamp )
                        localAction.Timestamp = action.Timestamp;
                }
                else
                    this[action.Type] = action;
            }

            /// <summary>
            /// Does nothing when empty. Otherwise it sends all actions for one location as an XML
            /// root of action elements, each with a type attribute and a date attribute when the
            /// action has a timestamp. It then clears the dictionary.
            /// </summary>
            public void Apply( MatchDataImporter importer, int locationId )
            {
                if( Count == 0 )
                    return;

                var temp = new StringBuilder();
                temp.Append( "<root>" );

                foreach( var action in this.Select( kvp => kvp.Value ) )
                {
                    if( action.Timestamp.HasValue )
                        temp.AppendFormat( "<action date=\"{0}\" type=\"{1}\"/>", SqlHelper.GetDateFullString( action.Timestamp.Value ), action.Type );
                    else
                        temp.AppendFormat( "<action type=\"{0}\"/>", action.Type );
                }

                temp.Append( "</root>" );

                importer.CurrentDb.ExecuteStoredProcedure( SpUpdateActionsForLocation, locationId, importer.timeStamp, importer.searchId, temp.ToString() );

                Clear();
            }
        }

        /// <summary>
        /// Produces SHA-1 hashes over UTF-16 bytes as 40 uppercase hex characters. The location
        /// hash covers LocationValueForHash alone, while the match hash covers it followed by
        /// match-specific text, so the location value must be set first. Assigning null stores an
        /// empty string.
        /// </summary>
        private class HashUpdater
        {
            private string locationValueForHash;

            public string LocationValueForHash
            {
                get { return locationValueForHash; }
                set { locationValueForHash = value ?? string.Empty; }
            }

            private SHA1CryptoServiceProvider sha1 = new SHA1CryptoServiceProvider();

            public HashUpdater()
            {
                locationValueForHash = string.Empty;
            }

            #region Calculate Hashes
            private string CalculateHash( string value )
            {
                return BitConverter.ToString( sha1.ComputeHash( Encoding.Unicode.GetBytes( value ) ) ).Replace( "-", "" );
            }

            public string CalculateLocationHash()
            {
                return CalculateHash( LocationValueForHash );
            }

            public string CalculateMatchHash( string matchSpecificValue )
            {
                return CalculateHash( LocationValueForHash + matchSpecificValue );
            }
            #endregion
        }
        #endregion
    }
}
