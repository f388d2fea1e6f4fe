-- MatchData: one row per match with its location's columns (Id is the match's id)
CREATE OR REPLACE VIEW MatchData AS
SELECT
	Matches.Id,
	Matches.MatchLocationId,
	Matches.Timestamp,
	Matches.Match,
	Matches.MatchTypeId,
	Matches.LastCount AS Count,
	Matches.LastActionId,
	Matches.Hash,
	MatchLocations.UserId,
	MatchLocations.EndpointId,
	MatchLocations.SourceEndpointId,
	MatchLocations.HostId,
	MatchLocations.Location,
	MatchLocations.LocationType,
	MatchLocations.LocationFileTypeId,
	MatchLocations.CreateDate,
	MatchLocations.ModifyDate,
	MatchLocations.AccessDate,
	MatchLocations.FileSize,
	MatchLocations.FileOwner,
	MatchLocations.FileAttributes
FROM Matches
JOIN MatchLocations ON MatchLocations.Id = Matches.MatchLocationId;
