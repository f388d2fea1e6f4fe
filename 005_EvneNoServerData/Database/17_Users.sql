-- Users, roles and permissions in the console (SettingsUsers, SettingsRoles, DataSelectorDialog).

-- func_Console_GetEndpoints(tag id, name filter, policy mode): the endpoints of the endpoints tree and the data selector
-- (EndpointsTree.LoadNodes): those in the tag, else those whose name is like the filter, else all; in policy mode
-- only the registered endpoints, which fetch policies.
CREATE OR REPLACE FUNCTION func_Console_GetEndpoints(p_tagId integer, p_filter text, p_policyMode integer)
RETURNS TABLE (Id integer, Name text, IsRegistered integer, State integer)
LANGUAGE sql STABLE AS $$
	SELECT Endpoints.Id, Endpoints.Name::text, CASE WHEN Endpoints.RegisteredId IS NULL THEN 0 ELSE 1 END, Endpoints.State
	FROM Endpoints
	WHERE (p_tagId IS NULL OR Endpoints.Id IN (SELECT EndpointId FROM TagsEndpoints WHERE TagId = p_tagId))
		AND (p_filter IS NULL OR Endpoints.Name LIKE p_filter::citext)
		AND (p_policyMode = 0 OR Endpoints.RegisteredId IS NOT NULL);
$$;
