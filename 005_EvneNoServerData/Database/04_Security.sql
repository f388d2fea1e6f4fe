-- Roles and permissions of the console accounts (MembershipHelper, PermissionsHelper).
-- User ids are the membership provider's user keys as text. Results follow SPResult:
-- 0 OK, 1 AlreadyExists, 2 NotFound, 3 RoleIsPopulated.

CREATE OR REPLACE FUNCTION Sec_GetAllRoles(p_applicationName text) RETURNS TABLE (RoleName text, RoleId uuid)
LANGUAGE sql STABLE AS $$
	SELECT Roles.RoleName::text, Roles.RoleId FROM Roles
	WHERE Roles.ApplicationName = p_applicationName::citext
	ORDER BY Roles.RoleName;
$$;

CREATE OR REPLACE FUNCTION Sec_GetUserRoles(p_userId text, p_applicationName text) RETURNS TABLE (RoleName text, RoleId uuid)
LANGUAGE sql STABLE AS $$
	SELECT Roles.RoleName::text, Roles.RoleId FROM Roles
	JOIN UsersInRoles ON UsersInRoles.RoleId = Roles.RoleId
	WHERE Roles.ApplicationName = p_applicationName::citext AND UsersInRoles.UserId = p_userId::citext
	ORDER BY Roles.RoleName;
$$;

CREATE OR REPLACE FUNCTION Sec_IsUserInRoles(p_userId text, p_applicationName text) RETURNS integer
LANGUAGE sql STABLE AS $$
	SELECT CASE WHEN EXISTS (SELECT 1 FROM Sec_GetUserRoles(p_userId, p_applicationName)) THEN 0 ELSE 2 END;
$$;

CREATE OR REPLACE FUNCTION Sec_IsUserInRole(p_applicationName text, p_userId text, p_roleName text) RETURNS integer
LANGUAGE sql STABLE AS $$
	SELECT CASE WHEN EXISTS (SELECT 1 FROM Sec_GetUserRoles(p_userId, p_applicationName) UserRoles
		WHERE UserRoles.RoleName::citext = p_roleName::citext) THEN 0 ELSE 2 END;
$$;

CREATE OR REPLACE FUNCTION Sec_RoleExists(p_applicationName text, p_roleName text) RETURNS integer
LANGUAGE sql STABLE AS $$
	SELECT CASE WHEN EXISTS (SELECT 1 FROM Roles WHERE ApplicationName = p_applicationName::citext
		AND RoleName = p_roleName::citext) THEN 0 ELSE 2 END;
$$;

CREATE OR REPLACE FUNCTION Sec_CreateRole(p_roleName text, p_applicationName text) RETURNS integer
LANGUAGE plpgsql AS $$
BEGIN
	INSERT INTO Roles (ApplicationName, RoleName) VALUES (p_applicationName, p_roleName)
	ON CONFLICT (ApplicationName, RoleName) DO NOTHING;
	RETURN CASE WHEN FOUND THEN 0 ELSE 1 END;
END;
$$;

-- Sec_DeleteRole(application, role, requires the role not populated)
CREATE OR REPLACE FUNCTION Sec_DeleteRole(p_applicationName text, p_roleName text, p_requiresNotPopulated boolean) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_roleId uuid;
BEGIN
	SELECT RoleId INTO v_roleId FROM Roles WHERE ApplicationName = p_applicationName::citext AND RoleName = p_roleName::citext;
	IF v_roleId IS NULL THEN
		RETURN 2;
	END IF;
	IF p_requiresNotPopulated AND EXISTS (SELECT 1 FROM UsersInRoles WHERE RoleId = v_roleId) THEN
		RETURN 3;
	END IF;
	DELETE FROM Roles WHERE RoleId = v_roleId;
	RETURN 0;
END;
$$;

CREATE OR REPLACE FUNCTION Sec_AddUserToRole(p_userId text, p_roleName text, p_applicationName text) RETURNS integer
LANGUAGE plpgsql AS $$
DECLARE
	v_roleId uuid;
BEGIN
	SELECT RoleId INTO v_roleId FROM Roles WHERE ApplicationName = p_applicationName::citext AND RoleName = p_roleName::citext;
	IF v_roleId IS NULL THEN
		RETURN 2;
	END IF;
	INSERT INTO UsersInRoles (UserId, RoleId) VALUES (p_userId, v_roleId) ON CONFLICT DO NOTHING;
	RETURN 0;
END;
$$;

CREATE OR REPLACE FUNCTION Sec_RemoveUserFromRole(p_userId text, p_roleName text, p_applicationName text) RETURNS integer
LANGUAGE plpgsql AS $$
BEGIN
	DELETE FROM UsersInRoles WHERE UserId = p_userId::citext AND RoleId IN (SELECT RoleId FROM Roles
		WHERE ApplicationName = p_applicationName::citext AND RoleName = p_roleName::citext);
	RETURN CASE WHEN FOUND THEN 0 ELSE 2 END;
END;
$$;

CREATE OR REPLACE FUNCTION Sec_RemoveUserFromAllRoles(p_userId text, p_applicationName text) RETURNS integer
LANGUAGE plpgsql AS $$
BEGIN
	DELETE FROM UsersInRoles WHERE UserId = p_userId::citext
		AND RoleId IN (SELECT RoleId FROM Roles WHERE ApplicationName = p_applicationName::citext);
	RETURN 0;
END;
$$;

-- Permissions: (PermissionId, Type, Value) rows; a user's values are OR-ed over the user's roles

CREATE OR REPLACE FUNCTION Sec_GetRolePermissions(p_roleId uuid) RETURNS TABLE (PermissionId integer, Type smallint, Value integer)
LANGUAGE sql STABLE AS $$
	SELECT Permissions.PermissionId, Permissions.Type, Permissions.Value FROM Permissions
	WHERE Permissions.RoleId = p_roleId;
$$;

CREATE OR REPLACE FUNCTION Sec_GetUserPermissions(p_userId text) RETURNS TABLE (PermissionId integer, Type smallint, Value integer)
LANGUAGE sql STABLE AS $$
	SELECT Permissions.PermissionId, Permissions.Type, bit_or(Permissions.Value) FROM Permissions
	JOIN UsersInRoles ON UsersInRoles.RoleId = Permissions.RoleId
	WHERE UsersInRoles.UserId = p_userId::citext
	GROUP BY Permissions.PermissionId, Permissions.Type;
$$;

-- Sec_GetPermission(user id, permission, type): the user's value, 0 when none
CREATE OR REPLACE FUNCTION Sec_GetPermission(p_userId text, p_permissionId integer, p_type integer) RETURNS integer
LANGUAGE sql STABLE AS $$
	SELECT COALESCE(bit_or(Permissions.Value), 0) FROM Permissions
	JOIN UsersInRoles ON UsersInRoles.RoleId = Permissions.RoleId
	WHERE UsersInRoles.UserId = p_userId::citext AND Permissions.PermissionId = p_permissionId AND Permissions.Type = p_type;
$$;

-- Sec_SetPermission(role id, permission, type, value): a value of 0 removes the permission
CREATE OR REPLACE FUNCTION Sec_SetPermission(p_roleId uuid, p_permissionId integer, p_type integer, p_value integer) RETURNS integer
LANGUAGE plpgsql AS $$
BEGIN
	IF p_value = 0 THEN
		DELETE FROM Permissions WHERE RoleId = p_roleId AND PermissionId = p_permissionId AND Type = p_type;
	ELSE
		INSERT INTO Permissions (RoleId, PermissionId, Type, Value) VALUES (p_roleId, p_permissionId, p_type, p_value)
		ON CONFLICT (RoleId, PermissionId, Type) DO UPDATE SET Value = EXCLUDED.Value;
	END IF;
	RETURN 0;
END;
$$;

-- Sec_SetPermissionByRoleName(application or NULL for every application, role, permission, type, value)
CREATE OR REPLACE FUNCTION Sec_SetPermissionByRoleName(p_applicationName text, p_roleName text, p_permissionId integer,
	p_type integer, p_value integer) RETURNS integer
LANGUAGE sql AS $$
	SELECT COUNT(Sec_SetPermission(Roles.RoleId, p_permissionId, p_type, p_value))::integer FROM Roles
	WHERE Roles.RoleName = p_roleName::citext AND (p_applicationName IS NULL OR Roles.ApplicationName = p_applicationName::citext);
$$;

-- Sec_AssignAllPermissionsToAdmin(application, role, highest code permission, code value, tag value,
-- code type, tag type, the all-endpoints tag permission id): every code permission and all the endpoints
CREATE OR REPLACE FUNCTION Sec_AssignAllPermissionsToAdmin(p_applicationName text, p_roleName text, p_maxCodePermission integer,
	p_codeValue integer, p_tagValue integer, p_codeType integer, p_tagType integer, p_allEndpointsId integer) RETURNS integer
LANGUAGE plpgsql AS $$
BEGIN
	PERFORM Sec_SetPermissionByRoleName(p_applicationName, p_roleName, Code.Id, p_codeType, p_codeValue)
	FROM generate_series(0, p_maxCodePermission) AS Code (Id);
	PERFORM Sec_SetPermissionByRoleName(p_applicationName, p_roleName, p_allEndpointsId, p_tagType, p_tagValue);
	RETURN 0;
END;
$$;

-- Sec_RemoveUnusedPermissions(highest code permission, code type, tag type, the all-endpoints tag permission id):
-- removes the code permissions the code no longer has and the permissions of removed tags
CREATE OR REPLACE FUNCTION Sec_RemoveUnusedPermissions(p_maxCodePermission integer, p_codeType integer, p_tagType integer,
	p_allEndpointsId integer) RETURNS integer
LANGUAGE plpgsql AS $$
BEGIN
	DELETE FROM Permissions WHERE Type = p_codeType AND (PermissionId < 0 OR PermissionId > p_maxCodePermission);
	DELETE FROM Permissions WHERE Type = p_tagType AND PermissionId <> p_allEndpointsId
		AND NOT EXISTS (SELECT 1 FROM Tags WHERE Tags.Id = Permissions.PermissionId);
	RETURN 0;
END;
$$;

-- func_Sec_GetAllowedEndpoints(user id, permission type, value): the endpoints on which the user's tag permissions
-- hold all the bits of value, through the all-endpoints permission (id 0), a tag of the endpoint or a tag above it
CREATE OR REPLACE FUNCTION func_Sec_GetAllowedEndpoints(p_userId text, p_type integer, p_value integer)
RETURNS TABLE (EndpointId integer)
LANGUAGE sql STABLE AS $$
	WITH Allowed AS (
		SELECT UserPermissions.PermissionId FROM Sec_GetUserPermissions(p_userId) UserPermissions
		WHERE UserPermissions.Type = p_type AND (UserPermissions.Value & p_value) = p_value
	)
	SELECT Endpoints.Id FROM Endpoints WHERE EXISTS (SELECT 1 FROM Allowed WHERE Allowed.PermissionId = 0)
	UNION
	SELECT Tagged.EndpointId FROM Allowed
	CROSS JOIN LATERAL func_Data_GetEndpointsForTag(Allowed.PermissionId) Tagged
	WHERE Allowed.PermissionId <> 0;
$$;
