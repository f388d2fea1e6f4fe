-- Functions of the console's settings pages (002: SettingsMappings through MappingsDataHandler).

-- The endpoint a mapping maps to, by name: the first of that name, added when missing (as the import adds endpoints)
CREATE OR REPLACE FUNCTION func_Console_EnsureMappedEndpoint(p_endpoint text) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_id integer;
BEGIN
	SELECT Id INTO v_id FROM Endpoints WHERE Name = p_endpoint::citext ORDER BY Id LIMIT 1;
	IF v_id IS NULL THEN
		INSERT INTO Endpoints (Name) VALUES (p_endpoint) RETURNING Id INTO v_id;
	END IF;
	RETURN v_id;
END;
$$;

-- Console_InsertMapping(location, endpoint name, mapped endpoint's name, remap): the new mapping's Id
CREATE OR REPLACE FUNCTION Console_InsertMapping(p_location text, p_endpointName text, p_endpoint text, p_remap smallint)
RETURNS integer
LANGUAGE sql AS $$
	INSERT INTO EndpointsMappings (Location, EndpointName, EndpointId, Remap)
	VALUES (p_location, p_endpointName, func_Console_EnsureMappedEndpoint(p_endpoint), p_remap)
	RETURNING Id;
$$;

-- Console_UpdateMapping(id, location, endpoint name, mapped endpoint's name, remap): the number of mappings changed
CREATE OR REPLACE FUNCTION Console_UpdateMapping(p_id integer, p_location text, p_endpointName text, p_endpoint text,
	p_remap smallint) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_count integer;
BEGIN
	UPDATE EndpointsMappings SET Location = p_location, EndpointName = p_endpointName,
		EndpointId = func_Console_EnsureMappedEndpoint(p_endpoint), Remap = p_remap
	WHERE Id = p_id;
	GET DIAGNOSTICS v_count = ROW_COUNT;
	RETURN v_count;
END;
$$;
