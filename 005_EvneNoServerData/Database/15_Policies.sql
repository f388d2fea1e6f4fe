-- Functions of the console's Policy Management section (002: PoliciesDataHandler, TasksDataHandler, EditPolicyDialog,
-- PolicyAssocLoader). Called as SELECT * FROM name(values...), each value untyped, in the callers' order.
-- Priorities: 1 is the highest and the first in the tree. A policy in draft mode (DraftId) has a draft copy of the same
-- name and priority; the private policies of client tasks have the priority -1.

-- Console_GetPolicies(original only): the policies by priority, each draft after its policy (ParentId: the policy
-- whose draft it is); with original only, no drafts. The private policies of tasks are left out.
CREATE OR REPLACE FUNCTION Console_GetPolicies(p_original boolean)
RETURNS TABLE (Id uuid, Name text, ParentId uuid, Type integer)
LANGUAGE sql STABLE AS $$
	SELECT Policies.Id, Policies.Name::text, Parent.Id, Policies.Type
	FROM Policies
	LEFT JOIN Policies Parent ON Parent.DraftId = Policies.Id
	WHERE Policies.Priority >= 0 AND (Parent.Id IS NULL OR NOT p_original)
	ORDER BY Policies.Priority, Parent.Id IS NOT NULL, Policies.Name;
$$;

-- Console_CreatePolicy(name, version, definition, priority, ContainerType): the new policy's Id
CREATE OR REPLACE FUNCTION Console_CreatePolicy(p_name text, p_version bigint, p_definition text, p_priority integer, p_type integer)
RETURNS uuid
LANGUAGE sql AS $$
	INSERT INTO Policies (Name, Version, Definition, Priority, Type)
	VALUES (p_name, p_version, p_definition, p_priority, p_type)
	RETURNING Id;
$$;

-- Console_RenamePolicy(id, name): renames the policy with its draft, or the draft with its policy
CREATE OR REPLACE FUNCTION Console_RenamePolicy(p_id uuid, p_name text) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_count integer;
BEGIN
	UPDATE Policies SET Name = p_name
	WHERE Id = p_id OR DraftId = p_id OR Id = (SELECT DraftId FROM Policies WHERE Id = p_id);
	GET DIAGNOSTICS v_count = ROW_COUNT;
	RETURN v_count;
END;
$$;

-- Console_RemovePolicy(id): removes the policy with its draft, associations and the tasks no other policy holds; the
-- policies below it move up one. Removing a draft leaves its policy out of draft mode. 1 when removed, else 0.
CREATE OR REPLACE FUNCTION Console_RemovePolicy(p_id uuid) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_priority integer;
	v_draftId uuid;
BEGIN
	DELETE FROM Policies WHERE Id = p_id RETURNING Priority, DraftId INTO v_priority, v_draftId;
	IF NOT FOUND THEN
		RETURN 0;
	END IF;
	DELETE FROM Policies WHERE Id = v_draftId;
	DELETE FROM ClientTasks WHERE NOT EXISTS (SELECT 1 FROM ClientTasksAssociations WHERE ClientTaskId = ClientTasks.Id);
	UPDATE Policies SET DraftId = NULL WHERE DraftId = p_id;
	IF NOT FOUND AND v_priority > 0 THEN
		UPDATE Policies SET Priority = Priority - 1 WHERE Priority > v_priority;
	END IF;
	RETURN 1;
END;
$$;

-- Console_ReprioritizePolicy(policy id, id of the policy it is dropped on, their indexes in the tree, then four values
-- the caller passes as they are): the policy takes the priority of the other one, and the policies from there to its
-- old place move one towards it; drafts move with their policies. The tree's order is the priorities' order, so the
-- indexes and the last four values are not needed.
CREATE OR REPLACE FUNCTION Console_ReprioritizePolicy(p_currentId uuid, p_bumpedToId uuid, p_currentIndex integer,
	p_bumpedToIndex integer, p_value1 integer, p_type1 integer, p_value2 integer, p_type2 integer)
RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_from integer;
	v_to integer;
	v_count integer;
BEGIN
	SELECT Priority INTO v_from FROM Policies WHERE Id = p_currentId;
	SELECT Priority INTO v_to FROM Policies WHERE Id = p_bumpedToId;
	IF v_from IS NULL OR v_to IS NULL OR v_from < 0 OR v_to < 0 THEN
		RAISE EXCEPTION 'The policy was not found.';
	END IF;
	UPDATE Policies SET Priority = CASE WHEN Priority = v_from THEN v_to WHEN v_from > v_to THEN Priority + 1 ELSE Priority - 1 END
	WHERE Priority BETWEEN LEAST(v_from, v_to) AND GREATEST(v_from, v_to);
	GET DIAGNOSTICS v_count = ROW_COUNT;
	RETURN v_count;
END;
$$;

-- Console_AddPolicyAssociation(policy id, endpoint or tag id, DataAssociationType): 1 when added, 0 when it was there
CREATE OR REPLACE FUNCTION Console_AddPolicyAssociation(p_policyId uuid, p_elementId integer, p_type integer) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_count integer;
BEGIN
	INSERT INTO PolicyAssociations (PolicyId, ElementId, Type) VALUES (p_policyId, p_elementId, p_type)
	ON CONFLICT DO NOTHING;
	GET DIAGNOSTICS v_count = ROW_COUNT;
	RETURN v_count;
END;
$$;

-- Console_GetElementsForPolicy(policy id, tag id, DataAssociationType of endpoints, of tags): without a tag, the tags
-- and endpoints associated with the policy; with a tag, the tags and endpoints in it. Tags first, then by name;
-- an endpoint's AppliedVersion is the version of the policy it confirmed.
CREATE OR REPLACE FUNCTION Console_GetElementsForPolicy(p_policyId uuid, p_tagId integer, p_endpointType integer, p_tagType integer)
RETURNS TABLE (Type integer, Id integer, Name text, AppliedVersion bigint)
LANGUAGE sql STABLE AS $$
	SELECT Elements.Type, Elements.Id, Elements.Name, Elements.AppliedVersion FROM (
		SELECT p_tagType AS Type, Tags.Id, Tags.Name::text AS Name, NULL::bigint AS AppliedVersion
		FROM Tags
		WHERE CASE WHEN p_tagId IS NULL
			THEN Tags.Id IN (SELECT ElementId FROM PolicyAssociations WHERE PolicyId = p_policyId AND PolicyAssociations.Type = p_tagType)
			ELSE Tags.ParentId = p_tagId END
		UNION ALL
		SELECT p_endpointType, Endpoints.Id, Endpoints.Name::text, EndpointsPolicies.AppliedVersion
		FROM Endpoints
		LEFT JOIN EndpointsPolicies ON EndpointsPolicies.EndpointId = Endpoints.Id AND EndpointsPolicies.PolicyId = p_policyId
		WHERE CASE WHEN p_tagId IS NULL
			THEN Endpoints.Id IN (SELECT ElementId FROM PolicyAssociations WHERE PolicyId = p_policyId AND PolicyAssociations.Type = p_endpointType)
			ELSE Endpoints.Id IN (SELECT EndpointId FROM TagsEndpoints WHERE TagId = p_tagId) END
	) Elements
	ORDER BY Elements.Type = p_tagType DESC, Elements.Name;
$$;

-- Console_CreateClientTask(name, definition, TaskType): the new task's Id
CREATE OR REPLACE FUNCTION Console_CreateClientTask(p_name text, p_definition text, p_type integer) RETURNS uuid
LANGUAGE sql AS $$
	INSERT INTO ClientTasks (Name, Definition, Type) VALUES (p_name, p_definition, p_type)
	RETURNING Id;
$$;

-- Management_GetTasks(endpoint id): the client tasks of the policies that apply to the endpoint (ManagementService
-- hands them on with the merged policy)
CREATE OR REPLACE FUNCTION Management_GetTasks(p_endpointId integer) RETURNS TABLE (Id uuid, Name text, Definition text)
LANGUAGE sql STABLE AS $$
	SELECT DISTINCT ClientTasks.Id, ClientTasks.Name::text, ClientTasks.Definition
	FROM ClientTasks
	JOIN ClientTasksAssociations ON ClientTasksAssociations.ClientTaskId = ClientTasks.Id
	JOIN func_Data_GetPolicyIdsForEndpoint(p_endpointId) Applied ON Applied.PolicyId = ClientTasksAssociations.PolicyId
	WHERE ClientTasks.Definition IS NOT NULL;
$$;
