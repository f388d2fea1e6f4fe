-- Functions of the data layer (005). The SQL Server stand-in calls a procedure as SELECT * FROM name(values...),
-- passing each value untyped, so each function has one signature per name and argument count.

-- EncryptByPassPhrase / DecryptByPassPhrase over pgcrypto. Both give NULL for a NULL input;
-- decrypting with a wrong pass phrase gives NULL, as SQL Server does. Decrypted values are text
-- (the product encrypts text only), so CONVERT(NVARCHAR(MAX), DecryptByPassPhrase(..)) reads them unchanged.

CREATE OR REPLACE FUNCTION EncryptByPassPhrase(p_passphrase text, p_value text) RETURNS bytea
LANGUAGE sql IMMUTABLE AS $$
	SELECT pgp_sym_encrypt(p_value, p_passphrase);
$$;

CREATE OR REPLACE FUNCTION EncryptByPassPhrase(p_passphrase text, p_value bytea) RETURNS bytea
LANGUAGE sql IMMUTABLE AS $$
	SELECT pgp_sym_encrypt_bytea(p_value, p_passphrase);
$$;

CREATE OR REPLACE FUNCTION DecryptByPassPhrase(p_passphrase text, p_data bytea) RETURNS text
LANGUAGE plpgsql IMMUTABLE AS $$
BEGIN
	RETURN pgp_sym_decrypt(p_data, p_passphrase);
EXCEPTION WHEN others THEN
	RETURN NULL;
END;
$$;

-- A tag and all the tags under it
CREATE OR REPLACE FUNCTION func_Data_GetNestedTags(p_tagId integer) RETURNS TABLE (TagId integer)
LANGUAGE sql STABLE AS $$
	WITH RECURSIVE Nested (Id) AS (
		SELECT Id FROM Tags WHERE Id = p_tagId
		UNION
		SELECT Tags.Id FROM Tags JOIN Nested ON Tags.ParentId = Nested.Id
	)
	SELECT Id FROM Nested;
$$;

-- A tag and all the tags above it
CREATE OR REPLACE FUNCTION func_Data_GetParentTags(p_tagId integer) RETURNS TABLE (TagId integer)
LANGUAGE sql STABLE AS $$
	WITH RECURSIVE Parents (Id, ParentId) AS (
		SELECT Id, ParentId FROM Tags WHERE Id = p_tagId
		UNION
		SELECT Tags.Id, Tags.ParentId FROM Tags JOIN Parents ON Tags.Id = Parents.ParentId
	)
	SELECT Id FROM Parents;
$$;

-- The endpoints in a tag or in any tag under it
CREATE OR REPLACE FUNCTION func_Data_GetEndpointsForTag(p_tagId integer) RETURNS TABLE (EndpointId integer)
LANGUAGE sql STABLE AS $$
	SELECT DISTINCT TagsEndpoints.EndpointId
	FROM TagsEndpoints
	JOIN func_Data_GetNestedTags(p_tagId) Nested ON Nested.TagId = TagsEndpoints.TagId;
$$;

-- The published policies that apply to an endpoint, directly or through its tags and the tags above them
CREATE OR REPLACE FUNCTION func_Data_GetPolicyIdsForEndpoint(p_endpointId integer) RETURNS TABLE (PolicyId uuid)
LANGUAGE sql STABLE AS $$
	SELECT DISTINCT PolicyAssociations.PolicyId
	FROM PolicyAssociations
	WHERE ((PolicyAssociations.Type = 0 AND PolicyAssociations.ElementId = p_endpointId)
		OR (PolicyAssociations.Type = 1 AND PolicyAssociations.ElementId IN (
			SELECT Parents.TagId FROM TagsEndpoints
			CROSS JOIN LATERAL func_Data_GetParentTags(TagsEndpoints.TagId) Parents
			WHERE TagsEndpoints.EndpointId = p_endpointId)))
		-- a draft is not published
		AND PolicyAssociations.PolicyId NOT IN (SELECT DraftId FROM Policies WHERE DraftId IS NOT NULL);
$$;

-- Data_GetNewPoliciesForEndpoint(endpoint id, check only): the policies that apply to the endpoint and whose
-- version it has not confirmed, by priority. With check only: one row whose Result is 1 when any policy applies
-- to the endpoint, else 0.
CREATE OR REPLACE FUNCTION Data_GetNewPoliciesForEndpoint(p_endpointId integer, p_checkOnly boolean)
RETURNS TABLE (Result integer, PolicyId uuid, Name text, Definition text, Version bigint, Priority integer, Type integer)
LANGUAGE plpgsql STABLE AS $$
#variable_conflict use_column
BEGIN
	IF p_checkOnly THEN
		RETURN QUERY SELECT CASE WHEN EXISTS (SELECT 1 FROM func_Data_GetPolicyIdsForEndpoint(p_endpointId)) THEN 1 ELSE 0 END,
			NULL::uuid, NULL::text, NULL::text, NULL::bigint, NULL::integer, NULL::integer;
		RETURN;
	END IF;

	RETURN QUERY
	SELECT 1, Policies.Id, Policies.Name::text, Policies.Definition, Policies.Version, Policies.Priority, Policies.Type
	FROM Policies
	JOIN func_Data_GetPolicyIdsForEndpoint(p_endpointId) Applied ON Applied.PolicyId = Policies.Id
	LEFT JOIN EndpointsPolicies ON EndpointsPolicies.PolicyId = Policies.Id AND EndpointsPolicies.EndpointId = p_endpointId
	WHERE EndpointsPolicies.AppliedVersion IS DISTINCT FROM Policies.Version
	ORDER BY Policies.Priority;
END;
$$;

-- Data_HasTagPolicy(tag id, SearchDirection): 1 when a policy is associated with the tag or, Up (1), a tag above it
-- or, Down (2), a tag under it; else 0
CREATE OR REPLACE FUNCTION Data_HasTagPolicy(p_tagId integer, p_direction integer) RETURNS integer
LANGUAGE sql STABLE AS $$
	SELECT CASE WHEN EXISTS (
		SELECT 1 FROM PolicyAssociations
		WHERE PolicyAssociations.Type = 1 AND (PolicyAssociations.ElementId = p_tagId
			OR ((p_direction & 1) <> 0 AND PolicyAssociations.ElementId IN (SELECT TagId FROM func_Data_GetParentTags(p_tagId)))
			OR ((p_direction & 2) <> 0 AND PolicyAssociations.ElementId IN (SELECT TagId FROM func_Data_GetNestedTags(p_tagId))))
	) THEN 1 ELSE 0 END;
$$;

-- Data_SetEndpointState(endpoint id, EndpointState to set, EndpointState to clear)
CREATE OR REPLACE FUNCTION Data_SetEndpointState(p_endpointId integer, p_toSet integer, p_toClear integer) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_count integer;
BEGIN
	UPDATE Endpoints SET State = (State | p_toSet) & ~p_toClear WHERE Id = p_endpointId;
	GET DIAGNOSTICS v_count = ROW_COUNT;
	RETURN v_count;
END;
$$;

-- Data_SetEndpointsState(tag id, EndpointState to set, EndpointState to clear): every endpoint in the tag or under it
CREATE OR REPLACE FUNCTION Data_SetEndpointsState(p_tagId integer, p_toSet integer, p_toClear integer) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_count integer;
BEGIN
	UPDATE Endpoints SET State = (State | p_toSet) & ~p_toClear
	WHERE Id IN (SELECT EndpointId FROM func_Data_GetEndpointsForTag(p_tagId));
	GET DIAGNOSTICS v_count = ROW_COUNT;
	RETURN v_count;
END;
$$;

-- Data_PruneEndpoints(batch size): removes up to batch size endpoints that no agent registered and that no data,
-- location or mapping refers to any more; returns how many were removed
CREATE OR REPLACE FUNCTION Data_PruneEndpoints(p_batchSize integer) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_count integer;
BEGIN
	DELETE FROM Endpoints WHERE Id IN (
		SELECT Endpoints.Id FROM Endpoints
		WHERE Endpoints.RegisteredId IS NULL
			AND NOT EXISTS (SELECT 1 FROM MatchLocations WHERE MatchLocations.EndpointId = Endpoints.Id
				OR MatchLocations.SourceEndpointId = Endpoints.Id)
			AND NOT EXISTS (SELECT 1 FROM MatchLocations JOIN EndpointsIps ON EndpointsIps.Id = MatchLocations.HostId
				WHERE EndpointsIps.EndpointId = Endpoints.Id)
			AND NOT EXISTS (SELECT 1 FROM LogData WHERE LogData.EndpointId = Endpoints.Id)
			AND NOT EXISTS (SELECT 1 FROM EndpointsMappings WHERE EndpointsMappings.EndpointId = Endpoints.Id)
		LIMIT p_batchSize);
	GET DIAGNOSTICS v_count = ROW_COUNT;
	DELETE FROM PolicyAssociations WHERE Type = 0 AND NOT EXISTS (SELECT 1 FROM Endpoints WHERE Endpoints.Id = PolicyAssociations.ElementId);
	RETURN v_count;
END;
$$;

-- Data_EnsureMatchType(id, name): adds the match type or renames it
CREATE OR REPLACE FUNCTION Data_EnsureMatchType(p_id integer, p_name text) RETURNS void
LANGUAGE sql AS $$
	INSERT INTO MatchTypes (Id, Name) VALUES (p_id, p_name)
	ON CONFLICT (Id) DO UPDATE SET Name = EXCLUDED.Name WHERE MatchTypes.Name IS DISTINCT FROM EXCLUDED.Name;
$$;

-- Service_GetConfig(service code, lock): the JobTypes the service runs (0 for an unknown code). With lock, the
-- caller's transaction holds the ServiceConfig table, so that one service at a time runs its jobs.
CREATE OR REPLACE FUNCTION Service_GetConfig(p_code text, p_lock boolean) RETURNS integer
LANGUAGE plpgsql AS $$
BEGIN
	IF p_lock THEN
		LOCK TABLE ServiceConfig IN EXCLUSIVE MODE;
	END IF;
	RETURN COALESCE((SELECT JobTypes FROM ServiceConfig WHERE Code = p_code::citext), 0);
END;
$$;
