-- The console's reports (002: ReportsTree, Reports, ReportFilterInfo): their procedures and the report definitions.

-- A filter column is a ReportsColumns row of the report's FilterColumnSetId set: Title, FieldDb (its SQL expression,
-- else Field) and, for a list column, the FilterPrimaryKeys row its values come from, the column joined to that
-- table's primary key (ForeignKey, none when the expression is the key itself) and a custom condition with the
-- {VALUE} or {XMLVALUE} token
ALTER TABLE ReportsColumns ADD COLUMN IF NOT EXISTS FilterPrimaryKeyId uuid NULL REFERENCES FilterPrimaryKeys (Id);
ALTER TABLE ReportsColumns ADD COLUMN IF NOT EXISTS ForeignKey citext NULL;
ALTER TABLE ReportsColumns ADD COLUMN IF NOT EXISTS Condition text NULL;

-- Reports_GetReports(title filter (LIKE pattern) or NULL, UserRole): the reports shown in the tree, those of a set
-- when the set's title matches; ShowGrid: the report has a column set; ShowChart: it has a chart style and SQL.
-- Every role sees every report.
CREATE OR REPLACE FUNCTION Reports_GetReports(p_filter text, p_role integer)
RETURNS TABLE (Id uuid, SetId uuid, Title citext, Style smallint, FolderId uuid, ShowGrid integer, ShowChart integer,
	FilterColumnSetId uuid, Flags integer, Sort integer)
LANGUAGE sql STABLE AS $$
	SELECT Reports.Id, Reports.SetId, Reports.Title, Reports.Style, COALESCE(ReportsSets.FolderId, Reports.FolderId),
		CASE WHEN Reports.ColumnSetId IS NULL THEN 0 ELSE 1 END,
		CASE WHEN Reports.Style <> 0 AND Reports.Sql IS NOT NULL THEN 1 ELSE 0 END,
		Reports.FilterColumnSetId, Reports.Flags, Reports.Sort
	FROM Reports
	LEFT JOIN ReportsSets ON ReportsSets.Id = Reports.SetId
	WHERE (Reports.Flags & 1) <> 0
		AND (p_filter IS NULL OR Reports.Title LIKE p_filter OR ReportsSets.Title LIKE p_filter)
	ORDER BY Reports.Sort;
$$;

-- Reports_GetSavedReports(user id, NULL for an administrator; title filter or NULL): the saved filters the user may
-- see (own, public, or shared with the roles of its owner) with their base report; IsOwner: 1 when the user may
-- delete it
CREATE OR REPLACE FUNCTION Reports_GetSavedReports(p_userId text, p_filter text)
RETURNS TABLE (BaseReportId uuid, Title citext, Style smallint, Id integer, IsOwner integer, ShowGrid integer,
	ShowChart integer, Flags integer)
LANGUAGE sql STABLE AS $$
	SELECT SavedReports.BaseReportId, SavedReports.Title, Reports.Style, SavedReports.Id,
		CASE WHEN p_userId IS NULL OR SavedReports.UserId = p_userId THEN 1 ELSE 0 END,
		CASE WHEN Reports.ColumnSetId IS NULL THEN 0 ELSE 1 END,
		CASE WHEN Reports.Style <> 0 AND Reports.Sql IS NOT NULL THEN 1 ELSE 0 END,
		Reports.Flags
	FROM SavedReports
	JOIN Reports ON Reports.Id = SavedReports.BaseReportId
	WHERE (p_userId IS NULL OR SavedReports.UserId = p_userId OR SavedReports.Access = 2
			OR (SavedReports.Access = 1 AND EXISTS (SELECT 1 FROM UsersInRoles Mine
				JOIN UsersInRoles Owners ON Owners.RoleId = Mine.RoleId
				WHERE Mine.UserId = p_userId AND Owners.UserId = SavedReports.UserId)))
		AND (p_filter IS NULL OR SavedReports.Title LIKE p_filter)
	ORDER BY SavedReports.Title;
$$;

-- Reports_GetReportFilterColumns(report id): its filter columns (ReportColumnInfo) with their list's primary key
-- (PrimaryKeyInfo: key column, table, display column)
CREATE OR REPLACE FUNCTION Reports_GetReportFilterColumns(p_reportId uuid)
RETURNS TABLE (Id integer, Title citext, Definition citext, PrimaryKeyId uuid, ForeignKey citext, Condition text,
	PrimaryKeyColumn citext, TableDefinition citext, DisplayColumn citext)
LANGUAGE sql STABLE AS $$
	SELECT ReportsColumns.Id, ReportsColumns.Title, COALESCE(ReportsColumns.FieldDb, ReportsColumns.Field),
		ReportsColumns.FilterPrimaryKeyId, ReportsColumns.ForeignKey, ReportsColumns.Condition,
		FilterPrimaryKeys.PrimaryKeyColumn, FilterPrimaryKeys.TableDefinition, FilterPrimaryKeys.DisplayColumn
	FROM Reports
	JOIN ReportsColumns ON ReportsColumns.SetId = Reports.FilterColumnSetId
	LEFT JOIN FilterPrimaryKeys ON FilterPrimaryKeys.Id = ReportsColumns.FilterPrimaryKeyId
	WHERE Reports.Id = p_reportId
	ORDER BY ReportsColumns.Id;
$$;

-- The report definitions. Reports.Sql is the chart's T-SQL (first column: the label, a date for a line chart; second:
-- the value), {QUERY}..{/QUERY} marks the select that filters and security apply to, {DRILLDOWN} the value drilled
-- on; DataSql is the grid's: a condition on the match grid, or with Flags FullDataSql (2) a whole select whose
-- {ENDPOINTS}..{/ENDPOINTS} names the endpoint column. Flags ShowInTree (1). Style: ChartStyle.
-- Columns: DataType RecordFieldType, Flags ReportColumnFlags (1 sortable, 2 groupable), Align FieldAlignment. The titled
-- columns of a grid's set title the columns of its export query in their order (a match grid's: the match export's).

INSERT INTO ReportsFolders (Id, Title, Sort) VALUES ('8d0f3a52-3c1e-4b6e-9a51-000000000001', 'Reports', 1)
ON CONFLICT (Id) DO NOTHING;

INSERT INTO ReportsSets (Id, Title, Sort, FolderId)
VALUES ('8d0f3a52-3c1e-4b6e-9a51-000000000011', 'Matches', 1, '8d0f3a52-3c1e-4b6e-9a51-000000000001')
ON CONFLICT (Id) DO NOTHING;

INSERT INTO ReportsColumnSets (Id, RowClassHandlerType) VALUES
	('8d0f3a52-3c1e-4b6e-9a51-000000000021', '1'),	-- the match grid
	('8d0f3a52-3c1e-4b6e-9a51-000000000022', '0'),	-- the log grid
	('8d0f3a52-3c1e-4b6e-9a51-000000000023', '0'),	-- the matches' filter columns
	('8d0f3a52-3c1e-4b6e-9a51-000000000024', '0')	-- the log's filter columns
ON CONFLICT (Id) DO NOTHING;

INSERT INTO ReportsColumns (SetId, Title, Field, FieldDb, DataType, Flags, Width, Align, FilterPrimaryKeyId)
SELECT Columns.SetId::uuid, Columns.Title, Columns.Field, Columns.FieldDb, Columns.DataType, Columns.Flags, Columns.Width,
	Columns.Align, FilterPrimaryKeys.Id
FROM (VALUES
	(1, '8d0f3a52-3c1e-4b6e-9a51-000000000021', NULL, 'Id', NULL, 2, 0, 0, 0, NULL),
	(2, '8d0f3a52-3c1e-4b6e-9a51-000000000021', 'Time', 'Timestamp', NULL, 5, 1, 120, 1, NULL),
	(3, '8d0f3a52-3c1e-4b6e-9a51-000000000021', 'Endpoint', 'Endpoint', NULL, 1, 3, 100, 1, NULL),
	(4, '8d0f3a52-3c1e-4b6e-9a51-000000000021', 'File Owner', 'FileOwner', NULL, 1, 3, 80, 1, NULL),
	(5, '8d0f3a52-3c1e-4b6e-9a51-000000000021', 'User', 'User', NULL, 1, 3, 80, 1, NULL),
	(6, '8d0f3a52-3c1e-4b6e-9a51-000000000021', 'Type', 'MatchType', NULL, 1, 3, 100, 1, NULL),
	(7, '8d0f3a52-3c1e-4b6e-9a51-000000000021', 'Match', 'Match', NULL, 1, 1, 120, 1, NULL),
	(8, '8d0f3a52-3c1e-4b6e-9a51-000000000021', 'Count', 'Count', NULL, 2, 1, 50, 0, NULL),
	(9, '8d0f3a52-3c1e-4b6e-9a51-000000000021', 'Location', 'Location', NULL, 1, 1, 200, 1, NULL),
	(10, '8d0f3a52-3c1e-4b6e-9a51-000000000021', 'Location Type', 'LocationType', NULL, 1, 3, 80, 1, NULL),
	(11, '8d0f3a52-3c1e-4b6e-9a51-000000000021', 'Last Action', 'ActionName', NULL, 1, 3, 80, 1, NULL),
	(12, '8d0f3a52-3c1e-4b6e-9a51-000000000021', NULL, 'ActionColor', NULL, 2, 0, 0, 0, NULL),
	(13, '8d0f3a52-3c1e-4b6e-9a51-000000000022', NULL, 'Id', 'LogData.Id', 2, 0, 0, 0, NULL),
	(14, '8d0f3a52-3c1e-4b6e-9a51-000000000022', 'Time', 'Timestamp', 'LogData.Timestamp', 5, 1, 120, 1, NULL),
	(15, '8d0f3a52-3c1e-4b6e-9a51-000000000022', 'Endpoint', 'Endpoint', 'Endpoints.Name', 1, 3, 100, 1, NULL),
	(16, '8d0f3a52-3c1e-4b6e-9a51-000000000022', 'Type', 'Type', 'LogTypes.Name', 1, 3, 80, 1, NULL),
	(17, '8d0f3a52-3c1e-4b6e-9a51-000000000022', 'Message', 'Message', 'LogData.Message', 1, 1, 300, 1, NULL),
	(18, '8d0f3a52-3c1e-4b6e-9a51-000000000023', 'Date', 'Timestamp', 'MatchData.Timestamp', 5, 0, 0, 0, NULL),
	(19, '8d0f3a52-3c1e-4b6e-9a51-000000000023', 'Location', 'Location', 'MatchData.Location', 1, 0, 0, 0, NULL),
	(20, '8d0f3a52-3c1e-4b6e-9a51-000000000023', 'Match Types', 'MatchTypeId', 'MatchData.MatchTypeId', 2, 0, 0, 0, 'MatchTypes'),
	(21, '8d0f3a52-3c1e-4b6e-9a51-000000000023', 'Endpoints', 'EndpointId', 'MatchData.EndpointId', 2, 0, 0, 0, 'Endpoints'),
	(22, '8d0f3a52-3c1e-4b6e-9a51-000000000024', 'Date', 'Timestamp', 'LogData.Timestamp', 5, 0, 0, 0, NULL),
	(23, '8d0f3a52-3c1e-4b6e-9a51-000000000024', 'Message', 'Message', 'LogData.Message', 1, 0, 0, 0, NULL),
	(24, '8d0f3a52-3c1e-4b6e-9a51-000000000024', 'Message Type', 'LogTypeId', 'LogData.LogTypeId', 2, 0, 0, 0, 'LogTypes'),
	(25, '8d0f3a52-3c1e-4b6e-9a51-000000000024', 'Endpoints', 'EndpointId', 'LogData.EndpointId', 2, 0, 0, 0, 'Endpoints')
) AS Columns (N, SetId, Title, Field, FieldDb, DataType, Flags, Width, Align, PrimaryKeyTable)
LEFT JOIN FilterPrimaryKeys ON FilterPrimaryKeys.TableDefinition = Columns.PrimaryKeyTable
WHERE NOT EXISTS (SELECT 1 FROM ReportsColumns WHERE ReportsColumns.SetId = Columns.SetId::uuid)
ORDER BY Columns.N;

INSERT INTO Reports (Id, SetId, FolderId, Sort, Title, Style, Sql, Flags, DrillDownReport, DataSql, ColumnSetId,
	FilterColumnSetId)
VALUES
	('8d0f3a52-3c1e-4b6e-9a51-000000000031', '8d0f3a52-3c1e-4b6e-9a51-000000000011', NULL, 1, 'By Type', 2,
		'SELECT MatchTypes.Name AS Type, COUNT(MatchData.Id) AS Matches FROM MatchData JOIN MatchTypes ON MatchTypes.Id = MatchData.MatchTypeId GROUP BY MatchTypes.Name',
		1, '8d0f3a52-3c1e-4b6e-9a51-000000000032', NULL, '8d0f3a52-3c1e-4b6e-9a51-000000000021',
		'8d0f3a52-3c1e-4b6e-9a51-000000000023'),
	('8d0f3a52-3c1e-4b6e-9a51-000000000032', NULL, NULL, 0, 'Matches of type {DRILLDOWN} by Endpoint', 2,
		'SELECT Endpoints.Name AS Endpoint, COUNT(MatchData.Id) AS Matches FROM MatchData JOIN Endpoints ON Endpoints.Id = MatchData.EndpointId JOIN MatchTypes ON MatchTypes.Id = MatchData.MatchTypeId WHERE MatchTypes.Name = N''{DRILLDOWN}'' GROUP BY Endpoints.Name',
		0, NULL, 'MatchTypes.Name = N''{DRILLDOWN}''', '8d0f3a52-3c1e-4b6e-9a51-000000000021',
		'8d0f3a52-3c1e-4b6e-9a51-000000000023'),
	('8d0f3a52-3c1e-4b6e-9a51-000000000033', '8d0f3a52-3c1e-4b6e-9a51-000000000011', NULL, 2, 'By Endpoint', 2,
		'SELECT Endpoints.Name AS Endpoint, COUNT(MatchData.Id) AS Matches FROM MatchData JOIN Endpoints ON Endpoints.Id = MatchData.EndpointId GROUP BY Endpoints.Name',
		1, NULL, NULL, '8d0f3a52-3c1e-4b6e-9a51-000000000021', '8d0f3a52-3c1e-4b6e-9a51-000000000023'),
	('8d0f3a52-3c1e-4b6e-9a51-000000000034', NULL, '8d0f3a52-3c1e-4b6e-9a51-000000000001', 3, 'Log Messages by Day', 3,
		'SELECT Day, COUNT(*) AS Messages FROM ({QUERY}SELECT CAST(LogData.Timestamp AS date) AS Day FROM LogData{/QUERY}) AS Days WHERE Day IS NOT NULL GROUP BY Day ORDER BY Day',
		3, NULL,
		'SELECT LogData.Timestamp, Endpoints.Name AS Endpoint, LogTypes.Name AS Type, LogData.Message, LogData.Id FROM LogData JOIN Endpoints ON Endpoints.Id = LogData.EndpointId JOIN LogTypes ON LogTypes.Id = LogData.LogTypeId{ENDPOINTS}LogData.EndpointId{/ENDPOINTS}',
		'8d0f3a52-3c1e-4b6e-9a51-000000000022', '8d0f3a52-3c1e-4b6e-9a51-000000000024')
ON CONFLICT (Id) DO NOTHING;
