-- Functions of the console's endpoints tree and its dialogs (002: EndpointsTree, EditTagDialog, SearchNowDialog).
-- Called as SELECT * FROM name(values...), each value untyped, in the callers' order.

-- Console_MoveTag(tag id, new parent tag id or NULL for the top, PermissionType of tags): tag permissions stand on
-- the top tags and the tags under them inherit them, so a tag moved to the top keeps those of its former top tag,
-- and a tag moved under another loses its own
CREATE OR REPLACE FUNCTION Console_MoveTag(p_tagId integer, p_parentId integer, p_permissionType integer) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_topId integer;
BEGIN
	IF p_parentId IS NULL THEN
		SELECT Parents.TagId INTO v_topId FROM func_Data_GetParentTags(p_tagId) Parents
		JOIN Tags ON Tags.Id = Parents.TagId WHERE Tags.ParentId IS NULL;
		IF v_topId <> p_tagId THEN
			INSERT INTO Permissions (RoleId, PermissionId, Type, Value)
			SELECT RoleId, p_tagId, Type, Value FROM Permissions WHERE PermissionId = v_topId AND Type = p_permissionType
			ON CONFLICT (RoleId, PermissionId, Type) DO UPDATE SET Value = EXCLUDED.Value;
		END IF;
	ELSE
		DELETE FROM Permissions WHERE PermissionId = p_tagId AND Type = p_permissionType;
	END IF;
	UPDATE Tags SET ParentId = p_parentId WHERE Id = p_tagId;
	RETURN 0;
END;
$$;

-- Console_EditTag(tag id, name, TagType or NULL to keep it, query): renames the tag and sets its type and query;
-- returns -1 when there is no such tag, 1 when the type or the query changed (its endpoints are to be found again),
-- else 0
CREATE OR REPLACE FUNCTION Console_EditTag(p_tagId integer, p_name text, p_type integer, p_query text) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_count integer;
BEGIN
	UPDATE Tags SET Name = p_name WHERE Id = p_tagId;
	GET DIAGNOSTICS v_count = ROW_COUNT;
	IF v_count = 0 THEN
		RETURN -1;
	END IF;
	IF p_type IS NULL THEN
		RETURN 0;
	END IF;
	UPDATE Tags SET Type = p_type, Query = p_query
	WHERE Id = p_tagId AND (Type <> p_type OR Query IS DISTINCT FROM p_query::citext);
	GET DIAGNOSTICS v_count = ROW_COUNT;
	RETURN v_count;
END;
$$;

-- Console_GetSearchNowTasks(endpoint id, DataGatheringStatus.Scheduled, TaskHistoryState.Active): the endpoint's
-- immediate search tasks (TaskType.SearchNow, 2) with the state of their last run, and the private policies that
-- carry them; a task not yet run is scheduled, and so as active as a running one
CREATE OR REPLACE FUNCTION Console_GetSearchNowTasks(p_endpointId integer, p_scheduled integer, p_active integer)
RETURNS TABLE (TaskId uuid, LastState integer, PolicyId uuid)
LANGUAGE sql STABLE AS $$
	SELECT ClientTasks.Id, COALESCE(EndpointsTasks.LastRunState, p_active), ClientTasksAssociations.PolicyId
	FROM ClientTasks
	JOIN ClientTasksAssociations ON ClientTasksAssociations.ClientTaskId = ClientTasks.Id AND ClientTasksAssociations.Type = 1
	JOIN PolicyAssociations ON PolicyAssociations.PolicyId = ClientTasksAssociations.PolicyId
		AND PolicyAssociations.Type = 0 AND PolicyAssociations.ElementId = p_endpointId
	LEFT JOIN EndpointsTasks ON EndpointsTasks.TaskId = ClientTasks.Id AND EndpointsTasks.EndpointId = p_endpointId
	WHERE ClientTasks.Type = 2;
$$;
