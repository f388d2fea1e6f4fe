-- Rows the code needs to run. Roles, the admin account and its permissions, and the match types
-- are made by DataHelper.InitializeDb's regenerators.

-- DataHelper.InitializeDb runs the regenerators until the newest row says Initialized
INSERT INTO VersionInfo (Version, Date, Initialized)
SELECT '1.0', now(), 0 WHERE NOT EXISTS (SELECT 1 FROM VersionInfo);

-- JobTypes each service runs: the web services import, the server service runs every job
INSERT INTO ServiceConfig (Code, JobTypes) VALUES ('web', 16), ('win', 255) ON CONFLICT (Code) DO NOTHING;

-- The log types LogDataImporter knows
INSERT INTO LogTypes (Name)
SELECT Name FROM (VALUES ('Error'), ('Info'), ('Debug'), ('Search Result'), ('Locations Containing Matches'),
	('File Searched'), ('Location Searched'), ('Secure Item Skipped'), ('Location Skipped'), ('User Action')) AS Seed (Name)
ON CONFLICT (Name) DO NOTHING;

-- The tables the data grids' list filters read
INSERT INTO FilterPrimaryKeys (TableDefinition, PrimaryKeyColumn, DisplayColumn)
VALUES ('Users', 'Id', 'Name'), ('Tags', 'Id', 'Name'), ('Endpoints', 'Id', 'Name'), ('LogTypes', 'Id', 'Name'),
	('MatchTypes', 'Id', 'Name'), ('LocationFileTypes', 'Id', 'Name')
ON CONFLICT (TableDefinition) DO NOTHING;
