/*
 * Handles the policy dialog's OK button by either renaming an existing policy or creating a new
 * one with a single container of the chosen type. Both paths trim the entered name and open a
 * transaction. They stop with an alreadyExists response of "1" when NameExists finds a matching
 * policy. Errors go to CooliteHelper with the event args.
 */
using System;
using System.Data;
using System.Linq;
using Coolite.Ext.Web;
using EvneNo.ClientSettings.Core;
using EvneNo.Console.Processing.Management;
using EvneNo.Console.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Web;
using DataHelper = EvneNo.Server.Data.DataHelper;

namespace EvneNo.Console.Dialogs
{
    public class EditPolicyDialog : System.Web.UI.UserControl
    {
        /// <summary>
        /// Called with the policy ID and the new name, in that order.
        /// </summary>
        private const string SpRenamePolicy = "Console_RenamePolicy";

        protected Store containerTypeStore;
        protected Window dialog;
        protected TextField nameTextField;
        protected ComboBox containerTypeComboBox;
        protected Button okButton;

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                // The combo is filled only on the first load, and Subnet is preselected by its
                // integer value.
                LoadContainerTypes();
                containerTypeComboBox.SelectedItem.Value = ((int)ContainerType.Subnet).ToString();
            }
        }

        /// <summary>
        /// Items are ordered by enum key, and each item's value is the key's integer as a string.
        /// </summary>
        private void LoadContainerTypes()
        {
            foreach (var typeMap in PoliciesDataHandler.ContainerTypeMap.OrderBy(c => c.Key))
            {
                containerTypeComboBox.Items.Add(new ListItem(typeMap.Value, ((int)typeMap.Key).ToString()));
            }
        }

        public void OnOkButtonClick(object sender, AjaxEventArgs e)
        {
            // bool.Parse throws if policyRename is missing or not a boolean, and this call sits
            // outside the try blocks below.
            if (bool.Parse(e.ExtraParams["policyRename"]))
            {
                RenamePolicy(e);
            }
            else
            {
                AddNewPolicy(e);
            }
        }

        private void RenamePolicy(AjaxEventArgs e)
        {
            try
            {
                var policyName = nameTextField.Text.Trim();
                using (var db = new DataHelper())
                {
                    db.BeginTransaction();
                    // An existing name ends the request before the rename and the commit, with
                    // only the alreadyExists flag set.
                    if (NameExists(db, policyName))
                    {
                        e.ExtraParamsResponse["alreadyExists"] = "1";
                        return;
                    }

                    db.ExecuteStoredProcedure(
                        SpRenamePolicy,
                        new Guid(e.ExtraParams["policyId"]),
                        policyName);
                    db.CommitTransaction();
                }
                // The trimmed name is returned to the client as Name.
                e.ExtraParamsResponse["Name"] = policyName;
            }
            catch (Exception ex)
            {
                CooliteHelper.HandleException(ex, e);
            }
        }

        /// <summary>
        /// A name counts as taken when a policy row has it, a non-zero Priority and a null DraftId;
        /// only the first row is read. Example: a row with the same name and Priority 0 does not
        /// count.
        /// </summary>
        private static bool NameExists(DataHelper db, string policyName)
        {
            var query = new SqlSelect(DbSchema.Policies);
            query.AddField(DbSchema.Policies.Id);
            query.Where.Add(DbSchema.Policies.Name, SqlComparisonOperator.Equal, policyName);
            query.Where.Add(DbSchema.Policies.Priority, SqlComparisonOperator.NotEqual, 0);
            query.Where.Add(DbSchema.Policies.DraftId, SqlComparisonOperator.IsNull);
            using (var rr = new Server.Data.RowReader(query, CommandBehavior.SingleRow, db))
            {
                return rr.Read();
            }
        }

        private void AddNewPolicy(AjaxEventArgs e)
        {
            try
            {
                int priority;

                // A missing or non-numeric priority is rejected before anything is written.
                if (!int.TryParse(e.ExtraParams["priority"], out priority))
                {
                    throw new ApplicationException("The priority could not be parsed");
                }

                var containerType = EnumUtility.Parse<ContainerType>(e.ExtraParams["containerType"]);

                var policyName = nameTextField.Text.Trim();

                var policy = new Policy { Name = policyName, Priority = priority };
                var container = new PolicyContainer { ContainerType = containerType };
                policy.Containers.Add(container);

                using (var db = new DataHelper())
                {
                    db.BeginTransaction();

                    if (NameExists(db, policy.Name))
                    {
                        e.ExtraParamsResponse["alreadyExists"] = "1";
                        return;
                    }

                    PoliciesDataHandler.CreatePolicy(db, policy);

                    db.CommitTransaction();
                }
            }
            catch (Exception ex)
            {
                CooliteHelper.HandleException(ex, e);
            }
        }
    }
}
