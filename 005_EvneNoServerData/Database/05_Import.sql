-- Functions of the upload import (011: MatchDataImporter, LogDataImporter, RemappingServiceJob) and of the
-- endpoint state job. Called as SELECT * FROM name(values...), each value untyped, in the callers' order.

-- Import_EnsureUser(name): the Users row of the name, added when missing
CREATE OR REPLACE FUNCTION Import_EnsureUser(p_name text) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_id integer;
BEGIN
	INSERT INTO Users (Name) VALUES (p_name) ON CONFLICT (Name) DO NOTHING;
	SELECT Id INTO v_id FROM Users WHERE Name = p_name::citext;
	RETURN v_id;
END;
$$;

-- Import_EnsureEndpoint(name, registered GUID or NULL, client version, platform): the endpoint that registered with
-- the GUID (or, the first time, the unregistered one of that name), else the one of that name; added when missing.
-- Returns its Id and Type (LocationType flags).
CREATE OR REPLACE FUNCTION Import_EnsureEndpoint(p_name text, p_guid uuid, p_clientVersion text, p_platform text)
RETURNS TABLE (Id integer, Type integer)
LANGUAGE plpgsql AS $$
#variable_conflict use_column
DECLARE
	v_id integer;
BEGIN
	IF p_guid IS NOT NULL THEN
		SELECT Endpoints.Id INTO v_id FROM Endpoints WHERE RegisteredId = p_guid;
		IF v_id IS NULL THEN
			SELECT Endpoints.Id INTO v_id FROM Endpoints WHERE Name = p_name::citext AND RegisteredId IS NULL ORDER BY Endpoints.Id LIMIT 1;
			UPDATE Endpoints SET RegisteredId = p_guid WHERE Endpoints.Id = v_id;
		END IF;
	ELSE
		SELECT Endpoints.Id INTO v_id FROM Endpoints WHERE Name = p_name::citext ORDER BY Endpoints.Id LIMIT 1;
	END IF;

	IF v_id IS NULL THEN
		INSERT INTO Endpoints (Name, RegisteredId) VALUES (p_name, p_guid) RETURNING Endpoints.Id INTO v_id;
	END IF;

	UPDATE Endpoints SET ClientVersion = COALESCE(p_clientVersion, ClientVersion), Platform = COALESCE(p_platform, Platform)
	WHERE Endpoints.Id = v_id AND (p_clientVersion IS NOT NULL OR p_platform IS NOT NULL);

	RETURN QUERY SELECT Endpoints.Id, Endpoints.Type FROM Endpoints WHERE Endpoints.Id = v_id;
END;
$$;

-- Import_RemoveIPs(endpoint id): forgets the endpoint's IP addresses (those no location names as its host)
CREATE OR REPLACE FUNCTION Import_RemoveIPs(p_endpointId integer) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_count integer;
BEGIN
	DELETE FROM EndpointsIps WHERE EndpointId = p_endpointId
		AND NOT EXISTS (SELECT 1 FROM MatchLocations WHERE MatchLocations.HostId = EndpointsIps.Id);
	GET DIAGNOSTICS v_count = ROW_COUNT;
	RETURN v_count;
END;
$$;

-- Import_EnsureEndpointIP(endpoint id, the four octets): the endpoint's address row, and whether it is new
CREATE OR REPLACE FUNCTION Import_EnsureEndpointIP(p_endpointId integer, p_o1 smallint, p_o2 smallint, p_o3 smallint, p_o4 smallint)
RETURNS TABLE (Id integer, IsNew boolean)
LANGUAGE plpgsql AS $$
#variable_conflict use_column
DECLARE
	v_id integer;
BEGIN
	SELECT EndpointsIps.Id INTO v_id FROM EndpointsIps WHERE EndpointId = p_endpointId
		AND Octet1 = p_o1 AND Octet2 = p_o2 AND Octet3 = p_o3 AND Octet4 = p_o4 ORDER BY EndpointsIps.Id LIMIT 1;
	IF v_id IS NOT NULL THEN
		RETURN QUERY SELECT v_id, false;
		RETURN;
	END IF;
	INSERT INTO EndpointsIps (EndpointId, Octet1, Octet2, Octet3, Octet4) VALUES (p_endpointId, p_o1, p_o2, p_o3, p_o4)
	RETURNING EndpointsIps.Id INTO v_id;
	RETURN QUERY SELECT v_id, true;
END;
$$;

-- Import_EnsureEndpointByIP(the four octets): the endpoint that has the address, else a new endpoint named by it.
-- Returns the endpoint's Id, Name and Type, the address row's Id and whether that row is new.
CREATE OR REPLACE FUNCTION Import_EnsureEndpointByIP(p_o1 smallint, p_o2 smallint, p_o3 smallint, p_o4 smallint)
RETURNS TABLE (EndpointId integer, Name text, Type integer, IpId integer, IsNew boolean)
LANGUAGE plpgsql AS $$
#variable_conflict use_column
DECLARE
	v_endpointId integer;
	v_ipId integer;
	v_new boolean := false;
BEGIN
	SELECT EndpointsIps.EndpointId, EndpointsIps.Id INTO v_endpointId, v_ipId FROM EndpointsIps
	WHERE Octet1 = p_o1 AND Octet2 = p_o2 AND Octet3 = p_o3 AND Octet4 = p_o4 ORDER BY EndpointsIps.Id LIMIT 1;
	IF v_ipId IS NULL THEN
		INSERT INTO Endpoints (Name) VALUES (concat_ws('.', p_o1, p_o2, p_o3, p_o4)) RETURNING Endpoints.Id INTO v_endpointId;
		INSERT INTO EndpointsIps (EndpointId, Octet1, Octet2, Octet3, Octet4) VALUES (v_endpointId, p_o1, p_o2, p_o3, p_o4)
		RETURNING EndpointsIps.Id INTO v_ipId;
		v_new := true;
	END IF;
	RETURN QUERY SELECT Endpoints.Id, Endpoints.Name::text, Endpoints.Type, v_ipId, v_new FROM Endpoints WHERE Endpoints.Id = v_endpointId;
END;
$$;

-- Import_EnsureEndpointMac(endpoint id, MAC address bytes)
CREATE OR REPLACE FUNCTION Import_EnsureEndpointMac(p_endpointId integer, p_mac bytea) RETURNS integer
LANGUAGE sql AS $$
	INSERT INTO EndpointsMacs (EndpointId, Mac)
	SELECT p_endpointId, p_mac WHERE NOT EXISTS (SELECT 1 FROM EndpointsMacs WHERE EndpointId = p_endpointId AND Mac = p_mac);
	SELECT 0;
$$;

-- Import_InsertSearchDetails(start, end, task id, locations, match locations, matches, secure items skipped): the new row's Id
CREATE OR REPLACE FUNCTION Import_InsertSearchDetails(p_start timestamp, p_end timestamp, p_taskId uuid, p_locations integer,
	p_matchLocations integer, p_matches integer, p_secureSkipped integer) RETURNS integer
LANGUAGE sql AS $$
	INSERT INTO SearchDetails (SearchStart, SearchEnd, TaskId, LocationsCount, MatchLocationsCount, MatchesCount, SecureSkippedCount)
	VALUES (p_start, p_end, p_taskId, p_locations, p_matchLocations, p_matches, p_secureSkipped)
	RETURNING Id;
$$;

-- The key a mapping compares with a location: its host (the host endpoint's name, or the address that stood for it)
-- when the location is on a network host or share, else the location itself
CREATE OR REPLACE FUNCTION func_Import_LocationKey(p_locationId integer, p_networkHost integer, p_networkShare integer) RETURNS text
LANGUAGE sql STABLE AS $$
	SELECT CASE
		WHEN (MatchLocations.LocationType & (p_networkHost | p_networkShare)) = 0 THEN MatchLocations.Location::text
		WHEN EndpointsIps.Id IS NOT NULL THEN concat_ws('.', EndpointsIps.Octet1, EndpointsIps.Octet2, EndpointsIps.Octet3, EndpointsIps.Octet4)
		ELSE Endpoints.Name::text END
	FROM MatchLocations
	LEFT JOIN EndpointsIps ON EndpointsIps.Id = MatchLocations.HostId
	LEFT JOIN Endpoints ON Endpoints.Id = MatchLocations.EndpointId
	WHERE MatchLocations.Id = p_locationId;
$$;

-- Import_FindMatchData(location hash, match hash, reporting endpoint id, is the searching endpoint, NetworkHost, NetworkShare):
-- the location the endpoint reported before, its match of that hash (NULL when new), the location's type and mapping key
CREATE OR REPLACE FUNCTION Import_FindMatchData(p_locationHash text, p_matchHash text, p_endpointId integer, p_isDefault boolean,
	p_networkHost integer, p_networkShare integer)
RETURNS TABLE (LocationId integer, MatchId integer, LocationType integer, LocationKey text)
LANGUAGE sql STABLE AS $$
	SELECT MatchLocations.Id, Matches.Id, MatchLocations.LocationType, func_Import_LocationKey(MatchLocations.Id, p_networkHost, p_networkShare)
	FROM MatchLocations
	LEFT JOIN Matches ON Matches.MatchLocationId = MatchLocations.Id AND Matches.Hash = p_matchHash::citext
	WHERE MatchLocations.Hash = p_locationHash::citext AND MatchLocations.SourceEndpointId = p_endpointId
	ORDER BY MatchLocations.Id
	LIMIT 1;
$$;

-- Import_UpdateMatchLocation(id, dates, size, owner, attributes, new endpoint id, new type, new location, host address id):
-- the NULL values of the last four leave the column as it is
CREATE OR REPLACE FUNCTION Import_UpdateMatchLocation(p_id integer, p_createDate timestamp, p_modifyDate timestamp, p_accessDate timestamp,
	p_fileSize bigint, p_fileOwner text, p_fileAttributes integer, p_endpointId integer, p_type integer, p_location text, p_hostId integer)
RETURNS integer
LANGUAGE sql AS $$
	UPDATE MatchLocations SET CreateDate = p_createDate, ModifyDate = p_modifyDate, AccessDate = p_accessDate, FileSize = p_fileSize,
		FileOwner = p_fileOwner, FileAttributes = p_fileAttributes, EndpointId = COALESCE(p_endpointId, EndpointId),
		LocationType = COALESCE(p_type, LocationType), Location = COALESCE(p_location, Location), HostId = COALESCE(p_hostId, HostId)
	WHERE Id = p_id;
	SELECT 0;
$$;

-- Import_UpdateMatch(match id, count, import time, action time, action type, search id, first action of the match):
-- records the action in the match's history (once) and, for the first action, the count the endpoint reported now
CREATE OR REPLACE FUNCTION Import_UpdateMatch(p_matchId integer, p_count integer, p_timestamp timestamp, p_actionTime timestamp,
	p_actionType integer, p_searchId integer, p_first boolean) RETURNS integer
LANGUAGE plpgsql AS $$
BEGIN
	IF p_first THEN
		UPDATE Matches SET LastCount = p_count, Timestamp = p_timestamp WHERE Id = p_matchId;
	END IF;
	INSERT INTO MatchDataHistory (MatchId, SearchId, Timestamp, ActionTime, ActionType)
	SELECT p_matchId, p_searchId, p_timestamp, p_actionTime, p_actionType
	WHERE NOT EXISTS (SELECT 1 FROM MatchDataHistory WHERE MatchId = p_matchId AND ActionType = p_actionType
		AND ActionTime IS NOT DISTINCT FROM p_actionTime);
	UPDATE Matches SET LastActionId = (SELECT Id FROM MatchDataHistory WHERE MatchId = p_matchId
		ORDER BY ActionTime DESC NULLS LAST, Id DESC LIMIT 1)
	WHERE Id = p_matchId;
	RETURN 0;
END;
$$;

-- Import_FindMatch(match hash, location id): the location's match of that hash, or NULL
CREATE OR REPLACE FUNCTION Import_FindMatch(p_matchHash text, p_locationId integer) RETURNS integer
LANGUAGE sql STABLE AS $$
	SELECT Id FROM Matches WHERE MatchLocationId = p_locationId AND Hash = p_matchHash::citext ORDER BY Id LIMIT 1;
$$;

-- Import_InsertMatch(location id, import time, match, match type id, count, match hash, pass phrase, action time, action type,
-- search id): the new match (its text encrypted with the pass phrase) with its first history row; returns its Id
CREATE OR REPLACE FUNCTION Import_InsertMatch(p_locationId integer, p_timestamp timestamp, p_match text, p_matchTypeId integer,
	p_count integer, p_matchHash text, p_passPhrase text, p_actionTime timestamp, p_actionType integer, p_searchId integer)
RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_id integer;
BEGIN
	INSERT INTO Matches (MatchLocationId, Timestamp, Match, MatchTypeId, LastCount, Hash)
	VALUES (p_locationId, p_timestamp, EncryptByPassPhrase(p_passPhrase, p_match), p_matchTypeId, p_count, p_matchHash)
	RETURNING Id INTO v_id;
	PERFORM Import_UpdateMatch(v_id, p_count, p_timestamp, p_actionTime, p_actionType, p_searchId, false);
	RETURN v_id;
END;
$$;

-- Import_InsertMatchData(import time, user id, endpoint id, reporting endpoint id, host address id, location, location type,
-- file type id, location hash, dates, size, owner, attributes, then Import_InsertMatch's match values): a new location with
-- its first match; returns the location's and the match's Id
CREATE OR REPLACE FUNCTION Import_InsertMatchData(p_timestamp timestamp, p_userId integer, p_endpointId integer, p_sourceEndpointId integer,
	p_hostId integer, p_location text, p_locationType integer, p_fileTypeId integer, p_locationHash text, p_createDate timestamp,
	p_modifyDate timestamp, p_accessDate timestamp, p_fileSize bigint, p_fileOwner text, p_fileAttributes integer, p_match text,
	p_matchTypeId integer, p_count integer, p_matchHash text, p_passPhrase text, p_actionTime timestamp, p_actionType integer,
	p_searchId integer)
RETURNS TABLE (LocationId integer, MatchId integer)
LANGUAGE plpgsql AS $$
DECLARE
	v_locationId integer;
BEGIN
	INSERT INTO MatchLocations (Timestamp, UserId, EndpointId, SourceEndpointId, HostId, Location, LocationType, LocationFileTypeId, Hash,
		CreateDate, ModifyDate, AccessDate, FileSize, FileOwner, FileAttributes)
	VALUES (p_timestamp, p_userId, p_endpointId, p_sourceEndpointId, p_hostId, p_location, p_locationType, p_fileTypeId, p_locationHash,
		p_createDate, p_modifyDate, p_accessDate, p_fileSize, p_fileOwner, p_fileAttributes)
	RETURNING Id INTO v_locationId;
	RETURN QUERY SELECT v_locationId, Import_InsertMatch(v_locationId, p_timestamp, p_match, p_matchTypeId, p_count, p_matchHash,
		p_passPhrase, p_actionTime, p_actionType, p_searchId);
END;
$$;

-- Import_InsertMatchDataHistory(import time, action time, action type, location hash, match hash, searching endpoint id, search id):
-- an action on a match that an earlier upload reported; returns the match's location id, or NULL when the match is not known
CREATE OR REPLACE FUNCTION Import_InsertMatchDataHistory(p_timestamp timestamp, p_actionTime timestamp, p_actionType integer,
	p_locationHash text, p_matchHash text, p_endpointId integer, p_searchId integer) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_locationId integer;
	v_matchId integer;
BEGIN
	SELECT MatchLocations.Id, Matches.Id INTO v_locationId, v_matchId
	FROM MatchLocations JOIN Matches ON Matches.MatchLocationId = MatchLocations.Id
	WHERE MatchLocations.Hash = p_locationHash::citext AND Matches.Hash = p_matchHash::citext
		AND (p_endpointId IS NULL OR MatchLocations.SourceEndpointId = p_endpointId)
	ORDER BY Matches.Id LIMIT 1;
	IF v_matchId IS NOT NULL THEN
		PERFORM Import_UpdateMatch(v_matchId, NULL, p_timestamp, p_actionTime, p_actionType, p_searchId, false);
	END IF;
	RETURN v_locationId;
END;
$$;

-- Import_UpdateActionsForLocation(location id, import time, search id, actions as <root><action date=".." type=".."/></root>):
-- records the actions taken on the whole location in the history of each of its matches
CREATE OR REPLACE FUNCTION Import_UpdateActionsForLocation(p_locationId integer, p_timestamp timestamp, p_searchId integer, p_actions text)
RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_action xml;
	v_matchId integer;
BEGIN
	FOREACH v_action IN ARRAY xpath('/root/action', p_actions::xml) LOOP
		FOR v_matchId IN SELECT Id FROM Matches WHERE MatchLocationId = p_locationId LOOP
			PERFORM Import_UpdateMatch(v_matchId, NULL, p_timestamp, ((xpath('/action/@date', v_action))[1]::text)::timestamp,
				((xpath('/action/@type', v_action))[1]::text)::integer, p_searchId, false);
		END LOOP;
	END LOOP;
	RETURN 0;
END;
$$;

-- Import_InsertLogData(time as the log file writes it, log type id, message, user id, endpoint id)
CREATE OR REPLACE FUNCTION Import_InsertLogData(p_timestamp text, p_logTypeId integer, p_message text, p_userId integer, p_endpointId integer)
RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_time timestamp;
BEGIN
	BEGIN
		v_time := p_timestamp::timestamp;
	EXCEPTION WHEN others THEN
		v_time := NULL;
	END;
	INSERT INTO LogData (Timestamp, EndpointId, UserId, LogTypeId, Message) VALUES (v_time, p_endpointId, p_userId, p_logTypeId, p_message);
	RETURN 0;
END;
$$;

-- Import_Remap(mapping location or NULL, mapping endpoint name or NULL, mapped endpoint id, Processed, ExtractedName, ExtractedIP,
-- Mapped): moves the processed locations that the mapping matches (by their key, see func_Import_LocationKey, and the name
-- of the endpoint that reported them) to the mapped endpoint, and marks them Mapped
CREATE OR REPLACE FUNCTION Import_Remap(p_location text, p_endpoint text, p_mappedEndpointId integer, p_processed integer,
	p_extractedName integer, p_extractedIp integer, p_mapped integer) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_count integer;
BEGIN
	UPDATE MatchLocations SET EndpointId = p_mappedEndpointId, LocationType = MatchLocations.LocationType | p_mapped
	FROM Endpoints Source
	WHERE Source.Id = MatchLocations.SourceEndpointId
		AND (MatchLocations.LocationType & p_processed) <> 0 AND (MatchLocations.LocationType & p_mapped) = 0
		AND (p_endpoint IS NULL OR Source.Name = p_endpoint::citext)
		AND (p_location IS NULL OR lower(func_Import_LocationKey(MatchLocations.Id, p_extractedName, p_extractedIp)) = lower(p_location));
	GET DIAGNOSTICS v_count = ROW_COUNT;
	RETURN v_count;
END;
$$;

-- Management_ClearEndpointState(endpoint id, EndpointState flags): clears those flags of the endpoint's state
DROP FUNCTION IF EXISTS Management_ClearEndpointState(integer, integer);
CREATE OR REPLACE FUNCTION Management_ClearEndpointState(p_endpointId integer, p_flags integer) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_count integer;
BEGIN
	UPDATE Endpoints SET State = State & ~p_flags WHERE Id = p_endpointId;
	GET DIAGNOSTICS v_count = ROW_COUNT;
	RETURN v_count;
END;
$$;
