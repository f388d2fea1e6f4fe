-- Functions of the console's endpoint status tabs (002: Controls/EndpointsStatus), each applied per endpoint
-- (OUTER APPLY name(Endpoints.Id) alias).

-- The client tasks of the policies that apply to an endpoint, with their last run on it (NULL when never run)
CREATE OR REPLACE FUNCTION func_Data_GetTasksForEndpoint(p_endpointId integer)
RETURNS TABLE (TaskId uuid, TaskName citext, TaskType integer, LastRunTime timestamp, LastRunState integer)
LANGUAGE sql STABLE AS $$
	SELECT DISTINCT ClientTasks.Id, ClientTasks.Name, ClientTasks.Type, EndpointsTasks.LastRunTime, EndpointsTasks.LastRunState
	FROM ClientTasks
	JOIN ClientTasksAssociations ON ClientTasksAssociations.ClientTaskId = ClientTasks.Id
	JOIN func_Data_GetPolicyIdsForEndpoint(p_endpointId) Applied ON Applied.PolicyId = ClientTasksAssociations.PolicyId
	LEFT JOIN EndpointsTasks ON EndpointsTasks.TaskId = ClientTasks.Id AND EndpointsTasks.EndpointId = p_endpointId;
$$;

-- The policies that apply to an endpoint, with their version and the version the endpoint applied (NULL when never)
CREATE OR REPLACE FUNCTION func_Data_GetPoliciesForEndpoint(p_endpointId integer)
RETURNS TABLE (PolicyId uuid, PolicyName citext, Version bigint, AppliedVersion bigint)
LANGUAGE sql STABLE AS $$
	SELECT Policies.Id, Policies.Name, Policies.Version, EndpointsPolicies.AppliedVersion
	FROM Policies
	JOIN func_Data_GetPolicyIdsForEndpoint(p_endpointId) Applied ON Applied.PolicyId = Policies.Id
	LEFT JOIN EndpointsPolicies ON EndpointsPolicies.PolicyId = Policies.Id AND EndpointsPolicies.EndpointId = p_endpointId;
$$;
