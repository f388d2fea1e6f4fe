/*
 * Defines the server's permissions as enum values, each of the first 25 members tagged by a
 * PermissionDescription attribute with a display label and a PermissionCategory of Security, Tags
 * or Various. The members declared after GlobalSettings add no values; they reuse those numbers
 * under other names. So the enum has 25 distinct values and many more names. PermissionCategory
 * gets its group labels through the same attribute.
 */
using System;
using System.ComponentModel;
using System.Linq;
using EvneNo.Server.Data.Security;

namespace EvneNo.Server.Data.Security
{
    /// <summary>
    /// Only CreateUser is numbered explicitly. The rest count up by one in declaration order, so
    /// RemoveUser is 1, CreateTag is 9 and GlobalSettings is 24. Inserting or reordering a main
    /// member renumbers every member after it, and the aliases below move with their targets.
    /// </summary>
    public enum Permission
    {
        // Security
        [PermissionDescription("Create User", Category = PermissionCategory.Security)]
        CreateUser = 0,

        [PermissionDescription("Remove User", Category = PermissionCategory.Security)]
        RemoveUser,

        [PermissionDescription("Recover Password", Category = PermissionCategory.Security)]
        RecoverPassword,

        [PermissionDescription("Change Password", Category = PermissionCategory.Security)]
        ChangePassword,

        [PermissionDescription("Unlock User", Category = PermissionCategory.Security)]
        UnlockUser,

        [PermissionDescription("Assign Role", Category = PermissionCategory.Security)]
        AssignRole,
        
        [PermissionDescription("Create Role", Category = PermissionCategory.Security)]
        CreateRole,

        [PermissionDescription("Remove Role", Category = PermissionCategory.Security)]
        RemoveRole,

        [PermissionDescription("Change Permissions", Category = PermissionCategory.Security)]
        ChangePermissions,

        // Tags
        [PermissionDescription("Create Simple", Category = PermissionCategory.Tags)]
        CreateTag,

        [PermissionDescription("Create IP Range", Category = PermissionCategory.Tags)]
        CreateTagIP,
        
        [PermissionDescription("Create Ldap Query", Category = PermissionCategory.Tags)]
        CreateTagLdap,

        [PermissionDescription("Rename", Category = PermissionCategory.Tags)]
        RenameTag,

        [PermissionDescription("Remove", Category = PermissionCategory.Tags)]
        RemoveTag,

        // Various
        [PermissionDescription("Edit or Remove Endpoint", Category = PermissionCategory.Various)]
        EditEndpoint,

        [PermissionDescription("Map Data", Category = PermissionCategory.Various)]
        MapData,

        [PermissionDescription("Delete Data", Category = PermissionCategory.Various)]
        DeleteData,

        [PermissionDescription("Save Filter as Public", Category = PermissionCategory.Various)]
        SaveFilterAsPublic,

        [PermissionDescription("Modify Active Directory Settings", Category = PermissionCategory.Various)]
        ModifyAD,

        [PermissionDescription("Exclude Data from Import", Category = PermissionCategory.Various)]
        ExcludeData,

        [PermissionDescription("Manage Policy", Category = PermissionCategory.Various)]
        ManagePolicy,

        [PermissionDescription("Export Reports", Category = PermissionCategory.Various)]
        ExportReports,

        [PermissionDescription("Schedule Export", Category = PermissionCategory.Various)]
        ScheduleExport,

        [PermissionDescription("Manage Service Jobs", Category = PermissionCategory.Various)]
        ManageService,

        [PermissionDescription("Set Global Settings", Category = PermissionCategory.Various)]
        GlobalSettings,

        // Names the console uses for the same permissions
        AnyPermission = CreateUser,
        /// <summary>
        /// An alias is the same value as its target: AnyPermission, AddUser and ManageUsers are all
        /// 0, so checking for any of them is checking for CreateUser. Enum.ToString on such a value
        /// may return any of the names that share it.
        /// </summary>
        AddUser = CreateUser,
        ManageUsers = CreateUser,
        SetUserPassword = RecoverPassword,
        ChangeUserPasswordWithoutOldPwd = RecoverPassword,
        ChangeUserPassword = ChangePassword,
        AssignUserRoles = AssignRole,
        ManageRoleMembers = AssignRole,
        CreateRoles = CreateRole,
        ManageRoles = CreateRole,
        /// <summary>
        /// EditRoles maps to RemoveRole (7), while CreateRoles and ManageRoles map to CreateRole
        /// (6), so these role names do not all pass on the same value.
        /// </summary>
        EditRoles = RemoveRole,
        AssignPermissions = ChangePermissions,
        ManageRolePermissions = ChangePermissions,
        /// <summary>
        /// Administrator is the single value 8, the same as ChangePermissions, with no other
        /// permission folded into it.
        /// </summary>
        Administrator = ChangePermissions,
        CreateModifySimpleTags = CreateTag,
        ManageEndpointTags = CreateTag,
        CreateModifyIPRangeTags = CreateTagIP,
        ManageLocationTags = CreateTagIP,
        CreateModifyLDAPTags = CreateTagLdap,
        ManageLDAPTags = CreateTagLdap,
        AdminTagPermissions = RenameTag,
        TagsRemove = RemoveTag,
        EndpointEditing = EditEndpoint,
        EndpointsRemove = EditEndpoint,
        ManageCustomMappingsSettings = MapData,
        ManageLocations = MapData,
        DataPurge = DeleteData,
        PurgeEndpointData = DeleteData,
        /// <summary>
        /// ReadResultData shares 16 with DataPurge and DeleteData, so it cannot be granted or
        /// checked apart from them.
        /// </summary>
        ReadResultData = DeleteData,
        TaskPublic = SaveFilterAsPublic,
        ManageFilters = SaveFilterAsPublic,
        ManageADSettings = ModifyAD,
        ModifyImportSettings = ExcludeData,
        ManageSearchStatus = ExcludeData,
        ManagePolicies = ManagePolicy,
        SettingsManagement = ManagePolicy,
        /// <summary>
        /// ManagePolicies, SettingsManagement, ConfigureWorkspace, ManageClientSettings,
        /// TaskManager and PerformImmediateSearch all equal ManagePolicy (20).
        /// </summary>
        ConfigureWorkspace = ManagePolicy,
        ManageClientSettings = ManagePolicy,
        TaskManager = ManagePolicy,
        PerformImmediateSearch = ManagePolicy,
        ExportOutput = ExportReports,
        WebConsoleExportScheduling = ScheduleExport,
        ManageExportSchedules = ScheduleExport,
        ManageServiceSettings = ManageService,
        ManageEvneNoServiceSettings = ManageService,
    }

    /// <summary>
    /// Groups the Permission members for display. None has no description, and no Permission member
    /// uses it.
    /// </summary>
    public enum PermissionCategory
    {
        None,
        [PermissionDescription("Security Administration")]
        Security,
        [PermissionDescription("Tags Editing")]
        Tags,
        [PermissionDescription("Various")]
        Various,
    }
}
