-- Functions of the management service (006: ManagementService), which the endpoints' agents call.
-- Called as SELECT * FROM name(values...), each value untyped, in the callers' order.

-- Management_RequestGuid(host name, platform, tag name): the endpoint of that name (a registered one first), added when
-- missing, keeps its GUID or gets a new one, takes the platform, and joins the tag of that name (a new simple tag at the
-- top when missing, which the Administrator role may see, as a tag made in the console). Returns the endpoint's Id and GUID.
CREATE OR REPLACE FUNCTION Management_RequestGuid(p_name text, p_platform text, p_tagName text)
RETURNS TABLE (Id integer, RegisteredId uuid)
LANGUAGE plpgsql AS $$
#variable_conflict use_column
DECLARE
	v_id integer;
	v_tagId integer;
BEGIN
	SELECT Endpoints.Id INTO v_id FROM Endpoints WHERE Name = p_name::citext
	ORDER BY Endpoints.RegisteredId IS NULL, Endpoints.Id LIMIT 1;
	IF v_id IS NULL THEN
		INSERT INTO Endpoints (Name) VALUES (p_name) RETURNING Endpoints.Id INTO v_id;
	END IF;
	UPDATE Endpoints SET RegisteredId = COALESCE(Endpoints.RegisteredId, gen_random_uuid()), Platform = COALESCE(p_platform, Platform)
	WHERE Endpoints.Id = v_id;

	IF COALESCE(p_tagName, '') <> '' THEN
		SELECT Tags.Id INTO v_tagId FROM Tags WHERE Name = p_tagName::citext ORDER BY Tags.Id LIMIT 1;
		IF v_tagId IS NULL THEN
			INSERT INTO Tags (Name) VALUES (p_tagName) RETURNING Tags.Id INTO v_tagId;
			PERFORM Sec_SetPermissionByRoleName(NULL, 'Administrator', v_tagId, 1, 7);
		END IF;
		INSERT INTO TagsEndpoints (TagId, EndpointId) VALUES (v_tagId, v_id) ON CONFLICT DO NOTHING;
	END IF;

	RETURN QUERY SELECT Endpoints.Id, Endpoints.RegisteredId FROM Endpoints WHERE Endpoints.Id = v_id;
END;
$$;

-- Management_GetClientState(endpoint id, client version): records the poll and the version; returns the EndpointState
CREATE OR REPLACE FUNCTION Management_GetClientState(p_endpointId integer, p_clientVersion text) RETURNS integer
LANGUAGE sql AS $$
	UPDATE Endpoints SET ClientVersion = COALESCE(p_clientVersion, ClientVersion), LastPoll = LOCALTIMESTAMP
	WHERE Id = p_endpointId
	RETURNING State;
$$;

-- Management_GetPolicies(endpoint id): the definitions and priorities of all the policies that apply to the endpoint
CREATE OR REPLACE FUNCTION Management_GetPolicies(p_endpointId integer) RETURNS TABLE (Definition text, Priority integer)
LANGUAGE sql STABLE AS $$
	SELECT Policies.Definition, Policies.Priority
	FROM Policies
	JOIN func_Data_GetPolicyIdsForEndpoint(p_endpointId) Applied ON Applied.PolicyId = Policies.Id
	WHERE Policies.Definition IS NOT NULL
	ORDER BY Policies.Priority;
$$;

-- Management_ConfirmPolicies(endpoint id): the endpoint applied the current version of each policy that applies to it
CREATE OR REPLACE FUNCTION Management_ConfirmPolicies(p_endpointId integer) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_count integer;
BEGIN
	DELETE FROM EndpointsPolicies WHERE EndpointId = p_endpointId
		AND PolicyId NOT IN (SELECT PolicyId FROM func_Data_GetPolicyIdsForEndpoint(p_endpointId));
	INSERT INTO EndpointsPolicies (EndpointId, PolicyId, AppliedVersion)
	SELECT p_endpointId, Policies.Id, Policies.Version
	FROM Policies
	JOIN func_Data_GetPolicyIdsForEndpoint(p_endpointId) Applied ON Applied.PolicyId = Policies.Id
	ON CONFLICT (EndpointId, PolicyId) DO UPDATE SET AppliedVersion = EXCLUDED.AppliedVersion;
	GET DIAGNOSTICS v_count = ROW_COUNT;
	RETURN v_count;
END;
$$;

-- Management_ReportTaskState(endpoint id, task id, TaskHistoryState): the task's last run on the endpoint
CREATE OR REPLACE FUNCTION Management_ReportTaskState(p_endpointId integer, p_taskId uuid, p_state integer) RETURNS integer
LANGUAGE sql AS $$
	INSERT INTO EndpointsTasks (EndpointId, TaskId, LastRunTime, LastRunState)
	VALUES (p_endpointId, p_taskId, LOCALTIMESTAMP, p_state)
	ON CONFLICT (EndpointId, TaskId) DO UPDATE SET LastRunTime = EXCLUDED.LastRunTime, LastRunState = EXCLUDED.LastRunState;
	SELECT 1;
$$;
