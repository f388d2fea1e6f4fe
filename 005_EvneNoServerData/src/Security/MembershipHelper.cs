/*
 * Wraps ASP.NET Membership and a set of stored procedures that keep roles and user-role links
 * scoped by the membership application name. Role lists come from GetRoles, which reads name and
 * Guid rows. The status procedures are compared with SPResult.OK. GetRegenerator returns an action
 * that first makes sure every required role exists, then makes sure the configured admin account
 * exists, is in the Administrator role and holds all permissions. The admin name and password are
 * read from the common app settings.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using System.Web.Security;
using System.DirectoryServices;
using EvneNo.Config;

namespace EvneNo.Server.Data.Security {
    public static class MembershipHelper {
        /// <summary>
        /// These two names are what GetRequiredRoleNames returns, so RegenerateRoles creates them
        /// when they are missing.
        /// </summary>
        public static readonly string RoleAdministrator = "Administrator";
        public static readonly string RoleUser = "User";
        /// <summary>
        /// Each procedure takes positional parameters, and their order differs between procedures:
        /// SpCreateRole takes the role and then the application name, while SpRoleExists and
        /// SpDeleteRole take the application name first.
        /// </summary>
        private const string SpGetAllRoles = "Sec_GetAllRoles";
        private const string SpGetUserRoles = "Sec_GetUserRoles";
        private const string SpCreateRole = "Sec_CreateRole";
        private const string SpDeleteRole = "Sec_DeleteRole";
        private const string SpRoleExists = "Sec_RoleExists";
        private const string SpAddUserToRole = "Sec_AddUserToRole";
        private const string SpIsUserInRole = "Sec_IsUserInRole";
        private const string SpIsUserInRoles = "Sec_IsUserInRoles";
        private const string SpRemoveUserFromRole = "Sec_RemoveUserFromRole";
        private const string SpRemoveUserFromAllRoles = "Sec_RemoveUserFromAllRoles";

        /// <summary>
        /// A new list is built on each call, so a caller may change it without affecting later
        /// calls.
        /// </summary>
        public static List<string> GetRequiredRoleNames() {
            return new List<string> { RoleAdministrator, RoleUser };
        }

        /// <summary>
        /// Whether the password meets the provider's rules: its length, non-alphanumeric characters and strength expression.
        /// </summary>
        public static bool MeetsPasswordRules(MembershipProvider provider, string password) {
            // A null password fails here, before any other provider rule is read.
            if (password == null || password.Length < provider.MinRequiredPasswordLength)
                return false;

            // Every character that is not a letter or digit counts, spaces included; for example
            // "abc#1 x" counts 2.
            int nonAlphanumeric = 0;
            foreach (char c in password)
                if (!char.IsLetterOrDigit(c))
                    nonAlphanumeric++;
            if (nonAlphanumeric < provider.MinRequiredNonAlphanumericCharacters)
                return false;
            // An empty or missing expression imposes no pattern. Otherwise Regex.IsMatch succeeds
            // when the pattern matches anywhere in the password, unless the pattern itself is
            // anchored.
            return string.IsNullOrEmpty(provider.PasswordStrengthRegularExpression)
                || System.Text.RegularExpressions.Regex.IsMatch(password, provider.PasswordStrengthRegularExpression);
        }

        public static string AdminUserName {
            // RegenerateAdmin does nothing when this value is empty, and in that case
            // IsAdministratorUserName is false for every name.
            get { return ConfigHelper.GetCommonAppSettingsValue("AdminUserName", false); }
        }

        /// <summary>
        /// This password is used both when the admin account is created and when
        /// ResetAdminUserPassword sets it again.
        /// </summary>
        private static string AdminUserPassword {
            get { return ConfigHelper.GetCommonAppSettingsValue("AdminUserPassword"); }
        }

        /// <summary>
        /// Every role procedure is scoped by this name, so an empty name, or one longer than 255
        /// characters, throws here instead of reaching the database.
        /// </summary>
        internal static string RolesApplicationName {
            get {
                var appName = System.Web.Security.Membership.ApplicationName;
                if (string.IsNullOrEmpty(appName) || appName.Length > 255)
                    throw new ApplicationException("The Application Name for the current Memberhip Provider is empty or too long (> 255)");
                return appName;
            }
        }

        public static bool IsAdministratorRole(string roleName) {
            // The comparison ignores case, so "administrator" also counts as the Administrator
            // role.
            return string.Compare(roleName, RoleAdministrator, true) == 0;
        }

        public static bool IsAdministratorUserName(string userName) {
            // With no admin name configured, no user is the admin, not even one whose name is
            // empty.
            string admUserName = AdminUserName;
            if (string.IsNullOrEmpty(admUserName))
                return false;
            return string.Compare(userName, admUserName, true) == 0;
        }

        /// <summary>
        /// Returns false for any user other than the configured admin. For the admin, it returns
        /// the result of ChangePassword.
        /// </summary>
        public static bool ResetAdminUserPassword(MembershipUser user) {
            if (IsAdministratorUserName(user.UserName)) {
                // Necesito resetear y cambiar la pass para que updatee el último updated date y el último failed reset pass date, así puedo estar seguro de que
                // la cuenta no se lockeará por un ataque de password brute-force
                string newPassword = user.ResetPassword();
                // The freshly generated password serves as the old password, so the change does
                // not need the current password.
                return user.ChangePassword(newPassword, AdminUserPassword);
            } else
                return false;
        }

        /// <summary>
        /// Each row must carry the role name in column 0 and its Guid in column 1. The reader and
        /// the DataHelper are both disposed before the list is returned.
        /// </summary>
        private static List<RoleInfo> GetRoles(string spName, params object[] parameters) {
            var lst = new List<RoleInfo>();
            using (DataHelper db = new DataHelper()) {
                using (RowReader rdr = new RowReader(spName, CommandBehavior.Default, db, parameters)) {
                    while (rdr.Read())
                        lst.Add(new RoleInfo(rdr.GetString(0), rdr.GetGuid(1)));
                }
            }
            return lst;
        }

        public static string GetUserId() {
            return GetUserId(null);
        }

        /// <summary>
        /// A null name means the current user. A given name is looked up with userIsOnline false,
        /// so its activity time is not updated. Returns null for an unknown user; otherwise it
        /// returns the provider key as text, which is the id the role procedures take.
        /// </summary>
        public static string GetUserId(string name) {
            MembershipUser user;
            if (name == null)
                user = System.Web.Security.Membership.GetUser();
            else
                user = System.Web.Security.Membership.GetUser(name, false);
            if (user == null)
                return null;
            else
                return user.ProviderUserKey.ToString();
        }

        public static List<RoleInfo> GetAllRoles() {
            return GetRoles(SpGetAllRoles, RolesApplicationName);
        }

        /// <summary>
        /// An unknown user gives null rather than an empty list, so callers can tell "no such user"
        /// apart from "no roles".
        /// </summary>
        public static List<RoleInfo> GetUserRoles(string userName) {
            string id = GetUserId(userName);
            if (id == null)
                return null;
            return GetRoles(SpGetUserRoles, id, RolesApplicationName);
        }

        /// <summary>
        /// Takes one user. An unknown or empty id gives false without touching the database;
        /// otherwise the result is true only when the procedure returns SPResult.OK.
        /// </summary>
        public static bool IsUserInRoles(string userName) {
            string id = GetUserId(userName);
            if (string.IsNullOrEmpty(id))
                return false;
            using (DataHelper db = new DataHelper()) {
                return db.ExecuteStoredProcedureIntScalar(SpIsUserInRoles, id, RolesApplicationName) == (int)SPResult.OK;
            }
        }

        /// <summary>
        /// The application name goes first here and the role second.
        /// </summary>
        private static bool RoleExists(DataHelper db, string roleName) {
            return db.ExecuteStoredProcedureIntScalar(SpRoleExists, RolesApplicationName, roleName) == (int)SPResult.OK;
        }

        public static void CreateRole(string roleName) {
            using (DataHelper db = new DataHelper()) {
                CreateRole(db, roleName);
            }
        }

        /// <summary>
        /// Maps the procedure result: OK returns, AlreadyExists throws InformationException, and
        /// any other code throws DataProcessingException. Taking the DataHelper lets
        /// RegenerateRoles create several roles on one connection.
        /// </summary>
        private static void CreateRole(DataHelper db, string roleName) {
            int rslt = db.ExecuteStoredProcedureIntScalar(SpCreateRole, roleName, RolesApplicationName);
            if (rslt == (int)SPResult.OK)
                return;
            if (rslt == (int)SPResult.AlreadyExists)
                throw new InformationException("The role already exists.");
            else
                throw new DataProcessingException("The role could not be created.");
        }

        /// <summary>
        /// requiresRoleNotPopulated is passed straight to the procedure, and the result is true
        /// only for SPResult.OK.
        /// </summary>
        public static bool DeleteRole(string roleName, bool requiresRoleNotPopulated) {
            using (DataHelper db = new DataHelper()) {
                return db.ExecuteStoredProcedureIntScalar(SpDeleteRole, RolesApplicationName, roleName, requiresRoleNotPopulated) == (int)SPResult.OK;
            }
        }

        /// <summary>
        /// The existing names are read first through GetAllRoles, on its own DataHelper; a second
        /// DataHelper then creates only the required roles that are absent. The check against
        /// existing names is exact and case-sensitive.
        /// </summary>
        private static void RegenerateRoles() {
            String[] roles = GetAllRoles().Select(role => role.Name).ToArray();
            using (DataHelper db = new DataHelper()) {
                MembershipHelper.GetRequiredRoleNames().ForEach(role => {
                    if (!roles.Contains(role))
                        CreateRole(db, role);
                });
            }
        }

        private static bool IsUserInRole(DataHelper db, string id, string roleName) {
            return db.ExecuteStoredProcedureIntScalar(SpIsUserInRole, RolesApplicationName, id, roleName) == (int)SPResult.OK;
        }

        /// <summary>
        /// Uses the provider key of the user as the id, so user must not be null.
        /// </summary>
        public static bool IsUserInAdminRole(DataHelper db, MembershipUser user) {
            return IsUserInRole(db, user.ProviderUserKey.ToString(), RoleAdministrator);
        }

        public static void AddUserToRole(string userName, string roleName) {
            using (DataHelper db = new DataHelper()) {
                AddUserToRole(db, System.Web.Security.Membership.GetUser(userName), roleName);
            }
        }

        public static void AddUserToRole(DataHelper db, MembershipUser user, string roleName) {
            // The procedure's result code is not read, so this reports no outcome beyond any
            // exception the call throws.
            db.ExecuteStoredProcedure(SpAddUserToRole, user.ProviderUserKey.ToString(), roleName, RolesApplicationName);
        }

        /// <summary>
        /// Role links are removed first because GetUserId needs the membership user to still exist.
        /// Passing true to DeleteUser also removes the user's related data.
        /// </summary>
        public static bool RemoveUser(DataHelper db, string userName) {
            db.ExecuteStoredProcedure(SpRemoveUserFromAllRoles, GetUserId(userName), RolesApplicationName);
            return System.Web.Security.Membership.DeleteUser(userName, true);
        }

        /// <summary>
        /// Returns early when no admin name is configured, or when the user is missing and the
        /// provider cannot manage users; in both cases no permissions are assigned. A newly created
        /// user is always added to Administrator, while an existing one is added only when it is
        /// not already a member. Every run past these checks calls AssignAllPermissionsToAdmin.
        /// </summary>
        private static void RegenerateAdmin(DataHelper db) {
            string userName = AdminUserName;
            if (string.IsNullOrEmpty(userName))
                return;
            bool needsToFix;
            MembershipUser user = System.Web.Security.Membership.GetUser(userName, false);
            if (user == null) {
                if (MembershipProvider.CanManageUsers) {
                    user = System.Web.Security.Membership.CreateUser(userName, AdminUserPassword);
                    needsToFix = true;
                } else
                    return;
            } else
                needsToFix = !IsUserInAdminRole(db, user);
            if (needsToFix)
                AddUserToRole(db, user, RoleAdministrator);
            PermissionsHelper.AssignAllPermissionsToAdmin(db);
        }

        public static void RemoveUserFromRole(string userName, string roleName) {
            using (DataHelper db = new DataHelper()) {
                db.ExecuteStoredProcedure(SpRemoveUserFromRole, System.Web.Security.Membership.GetUser(userName).ProviderUserKey.ToString(), roleName, RolesApplicationName);
            }
        }

        /// <summary>
        /// Roles are regenerated before the admin, because RegenerateAdmin adds the admin to the
        /// Administrator role, which must already exist. RegenerateRoles opens its own DataHelper,
        /// while RegenerateAdmin uses the db passed in.
        /// </summary>
        public static Action<DataHelper> GetRegenerator() {
            return (db) => {
                RegenerateRoles();
                RegenerateAdmin(db);
            };
        }

        /// <summary>
        /// Throws when the configured provider does not implement IMembershipProvider, so callers
        /// such as RegenerateAdmin never get null.
        /// </summary>
        public static IMembershipProvider MembershipProvider {
            get {
                var p = System.Web.Security.Membership.Provider as IMembershipProvider;
                if (p == null)
                    throw new ApplicationException("The current provider is null or does not implement IMembershipProvider");
                return p;
            }
        }
    }
}
