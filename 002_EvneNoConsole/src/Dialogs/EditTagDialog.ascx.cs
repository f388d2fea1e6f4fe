/*
 * Backs the dialog that creates root tags, creates nested tags and edits existing tags, with the
 * mode taken from a hidden field. Before the dialog shows, DialogOnBeforeShow checks the user's
 * tag permissions, fills the type store with the tag types the user may create or modify, and
 * enables or locks fields. Holders of AdminTagPermissions can get a rename-only edit.
 * OkButtonOnClick repeats the permission checks on submit, then calls CreateTag or EditTag, which
 * validate the query, write the Tags table inside a transaction and run TagProcessor for
 * non-simple tags. A successful create, or an edit of an LDAP tag, invalidates the authorization.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Coolite.Ext.Web;
using EvneNo.Console.Processing.EndpointsData;
using EvneNo.Console.Web;
using EvneNo.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Server.Data.Tags;

namespace EvneNo.Console.Dialogs
{
    public partial class EditTagDialog : System.Web.UI.UserControl
    {
        /// <summary>
        /// GetMode accepts only these numeric values from the hidden mode field, so the numbers
        /// must match what that field is given.
        /// </summary>
        internal enum EditTagMode
        {
            Create = 0,
            CreateNested = 1,
            Edit = 2,
        }

        /// <summary>
        /// Indexed by a TagType's integer value in CreateItemObject, so the order must follow those
        /// enum values.
        /// </summary>
        private static readonly string[] TypeTitles = new[] { "Simple", "IP Range", "LDAP Query" };

        private static readonly Permission[] TypePermissions = new[]
        {
            Permission.CreateModifySimpleTags,
            Permission.CreateModifyIPRangeTags,
            Permission.CreateModifyLDAPTags
        };

        private const string SpEditTag = "Console_EditTag";

        protected void Page_Load(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Builds an anonymous Value/Name item for the types store; a type value outside 0 to 2
        /// throws IndexOutOfRangeException.
        /// </summary>
        private object CreateItemObject(int type)
        {
            return new { Value = type, Name = TypeTitles[type] };
        }

        /// <summary>
        /// Rebinds typesStore with one item per permitted type and returns the first such type, or
        /// null when none is allowed. Distinct drops repeated enum values, and types other than
        /// Simple, IPRange and LdapQuery are skipped.
        /// </summary>
        private TagType? BuildTypesStore(Authorization auth)
        {
            var list = new List<object>();
            TagType? first = null;
            Permission p;

            foreach (TagType type in Enum.GetValues(typeof(TagType)).Cast<TagType>().Distinct())
            {
                switch (type)
                {
                    case TagType.Simple:
                        p = Permission.CreateModifySimpleTags;
                        break;
                    case TagType.IPRange:
                        p = Permission.CreateModifyIPRangeTags;
                        break;
                    case TagType.LdapQuery:
                        p = Permission.CreateModifyLDAPTags;
                        break;
                    default:
                        continue;
                }

                if (!auth.Check(p))
                    continue;

                if (!first.HasValue)
                    first = type;

                list.Add(CreateItemObject((int)type));
            }

            typesStore.DataSource = list;
            typesStore.DataBind();

            return first;
        }

        private void SetPermissionsFailure(AjaxEventArgs e)
        {
            e.Success = false;
            e.ErrorMessage = "You don't have the required permissions.";
        }

        /// <summary>
        /// ParseNodeId splits the "data" parameter into a node type and an id; anything that is not
        /// a tag node is rejected.
        /// </summary>
        private int GetTagId(AjaxEventArgs e)
        {
            int id;

            if (!NodesIdsHelper.IsTagType(NodesIdsHelper.ParseNodeId(e.ExtraParams["data"], out id)))
                throw new ApplicationException("Invalid node retrieved.");

            return id;
        }

        /// <summary>
        /// Unlike BuildTypesStore, an LDAP query tag also needs the Active Directory configuration
        /// to allow LDAP tags and be valid. Any other type, including ActiveDirectory, fails.
        /// </summary>
        private static bool VerifyTagPermissions(Authorization auth, TagType tagType)
        {
            if ((tagType == TagType.Simple && auth.Check(Permission.CreateModifySimpleTags)) ||
                (tagType == TagType.IPRange && auth.Check(Permission.CreateModifyIPRangeTags)) ||
                (tagType == TagType.LdapQuery && auth.Check(Permission.CreateModifyLDAPTags) &&
                     Config.ADConfiguration.Current.AllowLdapTags && Config.ADConfiguration.Current.IsValid))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Reads one tag under a snapshot-isolation transaction and returns null when no row has
        /// the id. The query column is read only for non-simple types, so a simple tag's Query
        /// stays unset.
        /// </summary>
        private static TagDataNode GetTagInfo(int id)
        {
            SqlSelect query = new SqlSelect(DbSchema.Tags);

            query.AddField(DbSchema.Tags.Name);
            query.AddField(DbSchema.Tags.Type);
            query.AddField(DbSchema.Tags.Query);

            query.Where.Add(DbSchema.Tags.Id, SqlComparisonOperator.Equals, id);

            using (DataHelper db = new DataHelper())
            {
                db.BeginTransaction(System.Data.IsolationLevel.Snapshot);

                TagDataNode result;
                using (RowReader r = new RowReader(query, System.Data.CommandBehavior.SingleRow, db))
                {
                    if(!r.Read())
                        return null;
                    
                    result = new TagDataNode(id, r.GetString(0), (TagType)r.GetByte(1));

                    if (result.Type != TagType.Simple)
                        result.Query = r.GetNString(2);
                }

                db.CommitTransaction();

                return result;
            }
        }

        /// <summary>
        /// Non-numeric text or a number outside 0 to 2 throws ApplicationException, which the AJAX
        /// handlers report as an error.
        /// </summary>
        private EditTagMode GetMode()
        {
            int mode;
            if (!int.TryParse(this.mode.Text, out mode) || !Enum.IsDefined(typeof(EditTagMode), mode))
                throw new ApplicationException("The mode value is unrecognized.");

            return (EditTagMode)mode;
        }

        /// <summary>
        /// Runs each time the dialog opens. In edit mode, a user with neither tag edit permission
        /// nor AdminTagPermissions is refused. If the user cannot modify the tag's type, the store
        /// holds only that type and the type and query fields are locked. Name and OK then stay
        /// usable only with AdminTagPermissions, which gives a rename-only dialog.
        /// </summary>
        protected void DialogOnBeforeShow(object sender, AjaxEventArgs e)
        {
            try
            {
                Authorization auth = WebHelper.Authorization;
                bool canUpdate;
                TagType? tagIniType = null;

                EditTagMode mode = GetMode();

                if (mode == EditTagMode.Edit)
                {
                    this.okButton.Text = "Apply";
                    this.dialog.Title = "Edit Tag";
                    this.dialog.IconCls = "iconTagEdit";

                    int id = GetTagId(e);
                    canUpdate = PermissionsHelper.HasTagEditPermission(auth, false);

                    if(!canUpdate && !auth.Check(Permission.AdminTagPermissions))
                    {
                        SetPermissionsFailure(e);
                        return;
                    }

                    var existing = GetTagInfo(id);

                    // Edit permission is not enough on its own: the user must also be allowed to
                    // modify this tag's particular type.
                    if (canUpdate)
                        canUpdate = VerifyTagPermissions(auth, existing.Type);

                    if (!canUpdate)
                    {
                        typesStore.DataSource = new object[] { CreateItemObject((int)existing.Type) };
                        typesStore.DataBind();
                        
                        tagIniType = existing.Type;

                        typeComboBox.Enabled = false;
                        this.queryTextField.Enabled = false;
                        okButton.Enabled = nameTextField.Enabled = auth.Check(Permission.AdminTagPermissions);
                    }
                    else
                        tagIniType = existing.Type;

                    this.queryTextField.Text = existing.Query;
                    this.nameTextField.Text = existing.Name;
                }
                else
                {
                    this.okButton.Text = "Create";
                    this.dialog.Title = "Create Tag";
                    this.dialog.IconCls = "iconTagAdd";

                    this.nameTextField.Text = string.Empty;
                    this.queryTextField.Text = string.Empty;
                    canUpdate = true;
                }

                // For full editing or any create, the store is rebuilt with every permitted type,
                // and the request fails if none is permitted. Create mode preselects the first
                // permitted type, edit mode keeps the tag's type, and the query field is enabled
                // only for non-simple types.
                if (canUpdate)
                {
                    okButton.Enabled = nameTextField.Enabled = typeComboBox.Enabled = true;

                    var first = BuildTypesStore(auth);

                    if (!first.HasValue)
                    {
                        SetPermissionsFailure(e);
                        return;
                    }
                    
                    if (!tagIniType.HasValue)
                        tagIniType = first;

                    queryTextField.Enabled = tagIniType.Value != TagType.Simple;
                }

                // Every path that gets here has set tagIniType, either to the existing type or to
                // the first permitted type.
                typeComboBox.SelectedItem.Value = ((int)tagIniType.Value).ToString();
            }
            catch (Exception ex)
            {
                CooliteHelper.HandleException(ex, e);
            }
        }

        /// <summary>
        /// Returns false only for ActiveDirectory. An IP range tag throws InformationException when
        /// its query is empty or IPRange.Parse rejects it, and other types pass without their query
        /// being checked.
        /// </summary>
        private static bool VerifyTagCreationParameters(TagType type, string query)
        {
            switch (type)
            {
                case TagType.Simple:
                    break;

                case TagType.IPRange:
                    if (string.IsNullOrEmpty(query))
                        throw new InformationException("The IP Range value is required.");

                    if (IPRange.Parse(query) == null)
                        throw new InformationException("The IP Range syntax is invalid.");
                    
                    break;

                case TagType.ActiveDirectory:
                    return false;
            }

            return true;
        }

        /// <summary>
        /// Returns false without touching the database when the name is empty or the type is
        /// refused. Otherwise it inserts the row, sets up role and admin permissions for a root
        /// tag, and processes non-simple tags before the commit.
        /// </summary>
        private static bool CreateTag(int? parentId, string name, TagType type, string query)
        {
            if (string.IsNullOrEmpty(name) || !VerifyTagCreationParameters(type, query))
                return false;
            
            using (DataHelper db = new DataHelper())
            {
                db.BeginTransaction();

                var insert = new SqlInsert(DbSchema.Tags, true);

                if (parentId != null)
                    insert.AddField(DbSchema.Tags.ParentId, parentId.Value);

                insert.AddField(DbSchema.Tags.Name, name);
                insert.AddField(DbSchema.Tags.Type, (int)type);
                // Simple tags store no query, whatever the text field held.
                insert.AddField(DbSchema.Tags.Query, type == TagType.Simple ? null : query);

                // The scalar returned by the insert is used as the new tag's id for the permission
                // and processing steps.
                int id = db.ExecuteIntScalar(insert);

                if (!parentId.HasValue)
                {
                    // For each non-admin role allowed to create this type, its minimal tag
                    // permissions are granted. If the first such role has none, it is remembered
                    // and later given ThisNodeAndChildren, unless a later qualifying role receives
                    // permissions. Example: roles A (none) then B (some) means B gets its set and
                    // A gets nothing; A alone means A gets ThisNodeAndChildren.
                    bool setInherit = true;
                    Guid? roleWithoutTagPermissionsId = null;

                    foreach (var role in MembershipHelper.GetUserRoles(null))
                    {
                        if (role.IsAdmin)
                            continue;

                        var permissions = PermissionsHelper.GetRolePermissions(role.Id);
                        bool check = ((type == TagType.Simple && permissions.Check(Permission.CreateModifySimpleTags)) ||
                             (type == TagType.IPRange && permissions.Check(Permission.CreateModifyIPRangeTags)) ||
                             (type == TagType.LdapQuery && permissions.Check(Permission.CreateModifyLDAPTags)));

                        if(check)
                        {
                            var minimal = permissions.GetMinimalTagPermissions();

                            if (minimal != TagPermissions.None)
                            {
                                PermissionsHelper.SetTagPermission(db, role.Id, id, minimal);

                                if (roleWithoutTagPermissionsId.HasValue)
                                    roleWithoutTagPermissionsId = null;
                                else if (setInherit)
                                    setInherit = false;
                            }
                            else if (setInherit)
                            {
                                roleWithoutTagPermissionsId = role.Id;
                                setInherit = false;
                            }
                        }
                    }

                    if (roleWithoutTagPermissionsId != null)
                        PermissionsHelper.SetTagPermission(db, roleWithoutTagPermissionsId.Value, id, TagPermissions.ThisNodeAndChildren);

                    // Done only for root tags; nested tags get no explicit permissions here.
                    PermissionsHelper.SetPermissionForAdmin(db, id, PermissionType.Tags);
                }

                if (type != TagType.Simple)
                {
                    // Runs on the same DataHelper before the commit.
                    new TagProcessor(db).ProcessTag(id, type, query);
                }

                db.CommitTransaction();

                return true;
            }
        }

        /// <summary>
        /// A null type means rename only: the type check, the type-change check and reprocessing
        /// are skipped, and null type and query are passed to Console_EditTag. When the stored type
        /// differs from the new one, policy recalculation is flagged for the tag and its parents. A
        /// -1 result returns false before the commit, and a positive result reprocesses the tag
        /// with the new query.
        /// </summary>
        private static bool EditTag(int id, string name, TagType? type, string query)
        {
            if (string.IsNullOrEmpty(name) || (type != null && !VerifyTagCreationParameters(type.Value, query)))
                return false;

            using (DataHelper db = new DataHelper())
            {
                db.BeginTransaction();

                if (type != null)
                {
                    var select = new SqlSelect(DbSchema.Tags);

                    select.AddField(DbSchema.Tags.Type);
                    select.Where.Add(DbSchema.Tags.Id, SqlComparisonOperator.Equals, id);

                    var prevType = (TagType)db.ExecuteIntScalar(select);

                    if (prevType != type || type == null)
                    {
                        PolicyRecalculationHandler.SetPolicyRecalculationByTag(
                            db, id, SearchDirection.ItemAndParents);
                    }
                }

                // Simple tags and rename-only calls pass a null query.
                int ret = db.ExecuteStoredProcedureIntScalar(SpEditTag, id, name, (type == null ? (int?)null : (int)type),
                                                             (type == null || type == TagType.Simple ? null : query));

                if (ret == -1)
                    return false;

                if (ret > 0 && type != null)
                    new TagProcessor(db).ProcessTag(id, type.Value, query);

                db.CommitTransaction();

                return true;
            }
        }

        /// <summary>
        /// Checks permissions again on submit. In edit mode, full editing needs the selected type
        /// to be allowed, tag edit permission, and permission for the tag's current type. Failing
        /// that, AdminTagPermissions allows a rename only; otherwise the request fails. A false
        /// result from CreateTag or EditTag marks the AJAX call failed.
        /// </summary>
        protected void OkButtonOnClick(object sender, AjaxEventArgs e)
        {
            try
            {
                Authorization auth = WebHelper.Authorization;
                // The type is read from the combo even for rename-only edits, where it is not
                // used.
                TagType type = (TagType)int.Parse(this.typeComboBox.SelectedItem.Value);
                bool isAlowedType = VerifyTagPermissions(auth, type);
                var mode = GetMode();

                if (mode == EditTagMode.Edit)
                {
                    bool updateName = false;
                    int id = GetTagId(e);
                    bool canEdit = isAlowedType && PermissionsHelper.HasTagEditPermission(auth, false);

                    if (canEdit)
                    {
                        var existing = GetTagInfo(id);
                        // A missing tag also ends full editing here, which leaves only the admin
                        // rename path.
                        canEdit = existing != null && VerifyTagPermissions(auth, existing.Type);
                    }

                    if (!canEdit)
                    {
                        if (WebHelper.Authorization.Check(Permission.AdminTagPermissions))
                        {
                            updateName = true;
                        }
                        else
                        {
                            SetPermissionsFailure(e);
                            return;
                        }
                    }

                    // Edit mode trims the name and query, while create passes the raw text.
                    string name = this.nameTextField.Text.Trim();
                    string query = this.queryTextField.Text.Trim();

                    if (updateName)
                    {
                        if (!EditTag(id, name, null, null))
                            CooliteHelper.SetAjaxFailure(e);
                    }
                    else
                    {
                        if (EditTag(id, name, type, query))
                        {
                            // Editing an LDAP query tag invalidates the authorization, as every
                            // successful create does.
                            if (type == TagType.LdapQuery)
                                auth.Invalidate();
                        }
                        else
                            CooliteHelper.SetAjaxFailure(e);
                    }
                }
                else
                {
                    if(!isAlowedType)
                    {
                        SetPermissionsFailure(e);
                        return;
                    }

                    // CreateNested takes the parent from the selected tag node. Plain Create makes
                    // a root tag, which also triggers the role permission setup in CreateTag.
                    int? parentId = mode == EditTagMode.CreateNested ? (int?)GetTagId(e) : null;

                    if (CreateTag(parentId, this.nameTextField.Text, type, this.queryTextField.Text))
                        auth.Invalidate();
                    else
                        CooliteHelper.SetAjaxFailure(e);
                }
            }
            catch (Exception ex)
            {
                // Exceptions, including InformationException from validation, are handed to
                // CooliteHelper for reporting.
                CooliteHelper.HandleException(ex, e);
            }
        }
    }
}
