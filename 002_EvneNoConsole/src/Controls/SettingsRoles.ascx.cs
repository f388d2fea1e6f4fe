/*
 * Drives the role-settings screen: a roles grid, a permissions grid and a tag-permissions grid for
 * the selected role, and a combo of tag permission levels. The two role-scoped grids share a
 * one-entry page cache of the selected role's permission list. That cache is keyed by the role
 * Guid taken from the request's id parameter. Each BeforeChanged handler writes the changes itself
 * and then sets e.Cancel. The permission and tag writers drop the cache entry after committing, so
 * the next refresh rereads it.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Coolite.Ext.Web;
using EvneNo.Console.Web;
using EvneNo.Server.Data;
using SD = EvneNo.Server.Data.Security;
using SqlBuilder = EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Console.Controls {
    public class SettingsRoles : System.Web.UI.UserControl {
        /// <summary>
        /// Pairs a TagPermissions value, stored as its Int32, with a display title for the levels
        /// combo.
        /// </summary>
        private class TagPermissionsItem : Pair<Int32, String> {
            public TagPermissionsItem(SD.TagPermissions permissions, String title) : base((Int32)permissions, title) { }
        }

        /// <summary>
        /// Row shape for the permissions grid. Value is true when the role holds the permission,
        /// and updated rows come back in this shape.
        /// </summary>
        private class PermissionItem {
            public Int32 Id { get; set; }
            public String Name { get; set; }
            public String Category { get; set; }
            public Boolean Value { get; set; }
        }

        /// <summary>
        /// Row shape for the tags grid. Id 0 is the all-endpoints row, and Value is a
        /// TagPermissions level held as an Int32.
        /// </summary>
        private class TagItem {
            public Int32 Id { get; set; }
            public String Name { get; set; }
            public Int32 Value { get; set; }
        }

        protected Store rolesStore;
        protected Store permissionsStore;
        protected Store tagsStore;
        protected Store comboStore;
        protected GridPanel rolesGrid;
        protected GridPanel permissionsGrid;
        protected GridPanel tagsGrid;
        protected ComboBox nodesValues;

        protected void Page_Load(object sender, EventArgs e) {
            if (!this.IsPostBack) {
                var auth = WebHelper.Authorization;
                // Fills the level combo on the first load only, ordered from None to Export Full.
                comboStore.DataSource = new[] {
                    new TagPermissionsItem(SD.TagPermissions.None, "None"),
                    new TagPermissionsItem(SD.TagPermissions.ViewMasked, "View Masked"),
                    new TagPermissionsItem(SD.TagPermissions.ExportMasked, "Export Masked"),
                    new TagPermissionsItem(SD.TagPermissions.ViewFull, "View Full"),
                    new TagPermissionsItem(SD.TagPermissions.ExportFull, "Export Full")
                };
                this.comboStore.DataBind();
            }
        }

        protected void StoreOnRefreshData(Object sender, StoreRefreshDataEventArgs e) {
            try {
                this.rolesStore.DataSource = SecurityDataHandler.GetRolesData();
                this.rolesStore.DataBind();
            }
            catch (Exception ex) {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        protected void StoreOnBeforeChanged(Object sender, BeforeStoreChangedEventArgs e) {
            try {
                SD.PermissionsHelper.VerifyPermission(SD.Permission.EditRoles);

                // Only deletions are acted on; added or updated role records in the change set are
                // ignored here.
                ChangeRecords<SD.RoleInfo> changes = e.DataHandler.ObjectData<SD.RoleInfo>();

                using (DataHelper dh = new DataHelper()) {
                    foreach (SD.RoleInfo role in changes.Deleted) {
                        // A throw here stops the loop, and this method does not restore roles
                        // already passed to DeleteRole before it.
                        if (role.IsAdmin) {
                            throw new InformationException("The Administrator role cannot be removed.");
                        }
                        if (!SD.MembershipHelper.DeleteRole(role.Name, false)) {
                            throw new InformationException("The role could not be removed.");
                        }
                    }

                    if (changes.Deleted.Count > 0) {
                        // The cached role list is dropped only when something was deleted, so
                        // later reads reload it.
                        HttpContext.Current.Cache.Remove("Roles");
                    }
                }
            }
            catch (Exception ex) {
                ExceptionHelper.HandleException(ex, true);
            }
            finally {
                // Cancelled on success and on failure alike, so the store's own change processing
                // is skipped; this handler has already done the work.
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Reads the role Guid from the id parameter. A missing or empty value throws
        /// ApplicationException, and text that is not a Guid makes the Guid constructor throw
        /// FormatException.
        /// </summary>
        private Guid GetRoleId(Coolite.Ext.Web.ParameterCollection coll) {
            String idStr = coll["id"];
            if (String.IsNullOrEmpty(idStr)) {
                throw new ApplicationException("The ID parameter was not supplied.");
            }
            return new Guid(idStr);
        }

        private SD.PermissionInfoList GetPermissionsList(StoreRefreshDataEventArgs e) {
            Guid roleId = this.GetRoleId(e.Parameters);

            // A cache hit needs the stored Guid to equal roleId. Otherwise the list is loaded from
            // the store and cached with one minute of absolute expiry. Example: after viewing role
            // A, a request for role B misses because First is A, so B's list is read and returned.
            Pair<Guid, SD.PermissionInfoList> cache = Cache["RolePermissions"] as Pair<Guid, SD.PermissionInfoList>;
            if (cache == null || cache.First != roleId) {
                SD.PermissionInfoList infos = SD.PermissionsHelper.GetRolePermissions(roleId);
                this.Cache.Add("RolePermissions", new Pair<Guid, SD.PermissionInfoList>(roleId, infos), null, DateTime.Now.AddMinutes(1), System.Web.Caching.Cache.NoSlidingExpiration, System.Web.Caching.CacheItemPriority.Normal, null);
                return infos;
            }
            return cache.Second;
        }

        protected void PermissionsStoreOnRefreshData(Object sender, StoreRefreshDataEventArgs e) {
            List<PermissionItem> items = new List<PermissionItem>();
            try {
                SD.PermissionInfoList permissionInfos = this.GetPermissionsList(e);
                // Walks the category tree breadth-first. Each dequeued category enqueues its
                // children and then emits its own permissions, so top-level rows come before
                // nested ones.
                Queue<SD.CategoryMetaData> queue = new Queue<SD.CategoryMetaData>(SD.PermissionsHelper.GetPermissionsStructure().Categories);

                // When the membership provider cannot manage users, permissions about managing
                // users are hidden here. They are also skipped on save.
                Boolean roleProviderEnabled = !SD.MembershipHelper.MembershipProvider.CanManageUsers;

                while (queue.Count > 0) {
                    SD.CategoryMetaData cat = queue.Dequeue();
                    foreach (SD.CategoryMetaData c in cat.Categories) {
                        queue.Enqueue(c);
                    }
                    foreach (SD.PermissionMetaData p in cat.Permissions) {
                        if (roleProviderEnabled && SD.PermissionsHelper.IsManageUsersPermission(p.Value)) {
                            continue;
                        }

                        // Category is the title of the immediate category, not its full path. Any
                        // value other than NoPermission shows as granted.
                        items.Add(new PermissionItem() {
                            Id = (Int32)p.Value,
                            Name = p.Description.Title,
                            Category = cat.Description.Title,
                            Value = permissionInfos.GetValue(p.Value) != SD.PermissionInfo.NoPermission
                        });
                    }
                }

                this.permissionsStore.DataSource = items;
                this.permissionsStore.DataBind();
            }
            catch (Exception ex) {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        protected void TagsStoreOnRefreshData(Object sender, StoreRefreshDataEventArgs e) {
            List<TagItem> items = new List<TagItem>();
            try {
                SD.PermissionInfoList permissionInfos = this.GetPermissionsList(e);

                // Adds a row for tagId with the role's level for that tag, or 0 when the list has
                // no entry for it.
                Action<Int32, String> addTag = delegate(Int32 tagId, String title) {
                    SD.PermissionInfo pi = permissionInfos.FindPermission(tagId);
                    TagItem item = new TagItem() {
                        Id = tagId,
                        Name = title,
                        Value = pi == null ? 0 : pi.Value
                    };
                    items.Add(item);
                };

                using (DataHelper dh = new DataHelper()) {
                    SqlBuilder.SqlSelect select = new SqlBuilder.SqlSelect(DbSchema.Tags);
                    select.AddField(DbSchema.Tags.Id);
                    select.AddField(DbSchema.Tags.Name);
                    select.Where.Add(DbSchema.Tags.ParentId, SqlBuilder.SqlComparisonOperator.Is);

                    // The synthetic all-endpoints row, with Id 0, is added before the query rows,
                    // so it comes first.
                    addTag(0, "All Endpoints");

                    using (RowReader rd = new RowReader(select, dh)) {
                        while (rd.Read()) {
                            addTag(rd.GetInt(0), rd.GetString(1));
                        }
                    }
                }

                this.tagsStore.DataSource = items;
                this.tagsStore.DataBind();
            }
            catch (Exception ex) {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        protected void PermissionsStoreOnBeforeChanged(Object sender, BeforeStoreChangedEventArgs e) {
            try {
                Guid roleId = this.GetRoleId(e.Parameters);

                // The role id is read before authorization is checked, so a missing id is reported
                // ahead of a missing permission.
                WebHelper.Authorization.Verify(SD.Permission.AssignPermissions);

                ChangeRecords<PermissionItem> changes = e.DataHandler.ObjectData<PermissionItem>();

                Boolean roleProviderEnabled = !SD.MembershipHelper.MembershipProvider.CanManageUsers;

                using (DataHelper dh = new DataHelper()) {
                    dh.BeginTransaction();
                    // Only updated rows are written. Each one sets or clears a single code
                    // permission for the role inside the shared transaction.
                    foreach (PermissionItem item in changes.Updated) {
                        if (roleProviderEnabled && SD.PermissionsHelper.IsManageUsersPermission((SD.Permission)item.Id)) {
                            continue;
                        }

                        SD.PermissionsHelper.SetCodePermission(dh, roleId, (SD.Permission)item.Id, item.Value);
                    }

                    dh.CommitTransaction();

                    // Removed only after the commit, so the next permissions or tags refresh
                    // reloads from the store.
                    this.Cache.Remove("RolePermissions");
                }
            }
            catch (Exception ex) {
                ExceptionHelper.HandleException(ex, true);
            }
            finally {
                e.Cancel = true;
            }
        }

        protected void TagsStoreOnBeforeChanged(Object sender, BeforeStoreChangedEventArgs e) {
            try {
                Guid roleId = this.GetRoleId(e.Parameters);

                WebHelper.Authorization.Verify(SD.Permission.AssignPermissions);

                ChangeRecords<TagItem> changes = e.DataHandler.ObjectData<TagItem>();

                using (DataHelper dh = new DataHelper()) {
                    dh.BeginTransaction();
                    foreach (TagItem item in changes.Updated) {
                        // Each row's Int32 Value is cast back to TagPermissions and saved for its
                        // tag; Id 0 is the all-endpoints row.
                        SD.PermissionsHelper.SetTagPermission(dh, roleId, item.Id, (SD.TagPermissions)item.Value);
                    }

                    dh.CommitTransaction();

                    this.Cache.Remove("RolePermissions");
                }
            }
            catch (Exception ex) {
                ExceptionHelper.HandleException(ex, true);
            }
            finally {
                e.Cancel = true;
            }
        }
    }
}
