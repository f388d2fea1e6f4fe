/*
 * Reads and writes policy rows and their associations with endpoints and tag values through a
 * DataHelper, keeping policy versions and endpoint recalculation flags in step with each change.
 * Methods that take a DataHelper run on the caller's connection and transaction. The RemovePolicy
 * and RemovePolicyAssociation overloads without one open their own transaction and commit only on
 * success. Removals, association changes and endpoint-affecting updates call
 * PolicyRecalculationHandler, and creates and updates stamp a fresh version from VersionHelper. It
 * also refreshes a local definitions file from a configured URL and maps versions to applied-state
 * labels.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using EvneNo.ClientSettings.Core;
using EvneNo.Console.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Serialization;

namespace EvneNo.Console.Processing.Management
{
    public static class PoliciesDataHandler
    {
        private const string SpGetPolicies = "Console_GetPolicies";
        private const string SpCreatePolicy = "Console_CreatePolicy";
        private const string SpRemovePolicy = "Console_RemovePolicy";
        private const string SpAddPolicyAssociation = "Console_AddPolicyAssociation";
        private const string SpReprioritizePolicy = "Console_ReprioritizePolicy";

        internal static void CreatePolicy(DataHelper db, Policy policy)
        {
            // Mutates the passed policy, which gets a new version here and its ID from the
            // procedure's scalar result. The stored type comes from the first container, or None
            // when there are none.
            policy.Version = VersionHelper.GetNewVersion();
            var type = policy.Containers.Any() ? policy.Containers.First().ContainerType : ContainerType.None;
            policy.ID = db.ExecuteStoredProcedureScalar<Guid>(SpCreatePolicy, policy.Name, policy.Version, policy.ToXmlString(), policy.Priority, type);
        }

        internal static bool RemovePolicy(DataHelper db, Guid id)
        {
            // Marks the policy's endpoints for recalculation before the row is removed; nothing
            // here commits, so the caller owns the transaction. Succeeds only when the procedure
            // reports exactly 1.
            PolicyRecalculationHandler.SetByPolicy(db, id, true);
            return (db.ExecuteStoredProcedureIntScalar(SpRemovePolicy, id) == 1);
        }

        internal static bool RemovePolicy(Guid id)
        {
            using (var db = new DataHelper())
            {
                db.BeginTransaction();
                PolicyRecalculationHandler.SetByPolicy(db, id, true);
                // On failure the method returns before CommitTransaction, so the commit is
                // skipped.
                if (db.ExecuteStoredProcedureIntScalar(SpRemovePolicy, id) != 1)
                    return false;
                db.CommitTransaction();
                return true;
            }
        }

        internal static bool UpdatePolicy(DataHelper db, Policy policy, bool updateEndpoints)
        {
            return UpdatePolicy(db, policy.ToXmlString(), policy.ID, updateEndpoints);
        }

        internal static bool UpdatePolicy(DataHelper db, Guid id)
        {
            return UpdatePolicy(db, null, id, true);
        }

        internal static bool UpdatePolicy(DataHelper db, string xmlString, Guid id, bool updateEndpoints)
        {
            // With updateEndpoints false only the row changes and no endpoint recalculation is
            // flagged.
            if (updateEndpoints)
                PolicyRecalculationHandler.SetByPolicy(db, id, false);
            var sql = new SqlUpdate(DbSchema.Policies);

            // A null or empty definition leaves the stored XML as it is, so the update only bumps
            // the version; the Guid-only overload relies on this.
            if (!String.IsNullOrEmpty(xmlString))
                sql.AddField(DbSchema.Policies.Definition, xmlString);
            sql.AddField(DbSchema.Policies.Version, VersionHelper.GetNewVersion());
            sql.Where.Add(DbSchema.Policies.Id, SqlComparisonOperator.Equals, id.ToString());

            // True only when exactly one row matched the ID.
            return (db.ExecuteNonQuery(sql) == 1);
        }

        // Callback(PolicyId, PolicyName, RelatedTaskId, PolicyType) 
        internal static void GetPolicies(bool original, Action<Guid, string, Guid?, ContainerType> action)
        {
            if (action == null)
                throw new ArgumentNullException("action", "action is null.");
            // Column 2 may be null (GetNGuid) and column 3 is cast to ContainerType; the callback
            // runs once per row while the reader is still open.
            using (var db = new DataHelper()) using (var reader = new RowReader(SpGetPolicies, System.Data.CommandBehavior.Default, db, original))
                while (reader.Read())
                    action(reader.GetGuid(0), reader.GetString(1), reader.GetNGuid(2), (ContainerType)reader.GetInt(3));
        }

        internal static Policy LoadPolicy(DataHelper db, Guid id)
        {
            var sql = new SqlSelect(DbSchema.Policies);
            sql.AddField(DbSchema.Policies.Definition);
            sql.Where.Add(DbSchema.Policies.Id, SqlComparisonOperator.Equals, id.ToString());
            var xml = db.ExecuteNStringScalar(sql);

            // If deserialization yields null, an empty Policy is returned instead, still carrying
            // the requested ID.
            var policy = Policy.FromXmlString(xml) ?? new Policy();
            policy.ID = id;
            return policy;
        }
        
        internal static bool AddPolicyAssociation(DataHelper db, Guid policyId, int elementId, DataAssociationType type)
        {
            // Endpoint associations flag that endpoint and tag-value associations flag endpoints
            // by tag. Any other type throws, but only after the procedure has reported 1; for any
            // other result nothing is flagged.
            if (db.ExecuteStoredProcedureIntScalar(SpAddPolicyAssociation, policyId, elementId, (int)type) == 1)
            {
                if (type == DataAssociationType.Endpoint)
                    PolicyRecalculationHandler.SetHasPolicy(db, elementId);
                else if (type == DataAssociationType.TagValue)
                    PolicyRecalculationHandler.SetHasPolicyByTag(db, elementId);
                else throw new ArgumentOutOfRangeException("type");
            }
            // The result is true whenever no exception occurs, whatever the procedure returned.
            return true;
        }

        internal static bool RemovePolicyAssociation(Guid policyId, int elementId, DataAssociationType type)
        {
            using (var db = new DataHelper())
            {
                db.BeginTransaction();
                if (!RemovePolicyAssociation(db, policyId, elementId, type))
                    return false;
                db.CommitTransaction();
                return true;
            }
        }

        internal static bool RemovePolicyAssociation(DataHelper db, Guid policyId, int elementId, DataAssociationType type)
        {
            var sql = new SqlDelete(DbSchema.PolicyAssociations);
            sql.Where.Add(DbSchema.PolicyAssociations.PolicyId, SqlComparisonOperator.Equals, policyId.ToString());
            sql.Where.Add(DbSchema.PolicyAssociations.ElementId, SqlComparisonOperator.Equals, elementId);
            sql.Where.Add(DbSchema.PolicyAssociations.Type, SqlComparisonOperator.Equals, (int)type);

            // The delete must match policy, element and type together and remove exactly one row;
            // otherwise nothing is flagged and false is returned.
            if (db.ExecuteNonQuery(sql) != 1)
                return false;
            // An unsupported type throws only after the delete has run, so undoing it falls to the
            // caller's transaction.
            if (type == DataAssociationType.Endpoint)
                PolicyRecalculationHandler.SetPolicyRecalculation(db, elementId);
            else if (type == DataAssociationType.TagValue)
                PolicyRecalculationHandler.SetPolicyRecalculationByTag(db, elementId);
            else throw new ArgumentOutOfRangeException("type");
            return true;
        }

        #region Definitions Update

        private static string DefinitionsUpdateUrl
        {
            get { return ConfigurationManager.AppSettings["DefinitionsUpdateUrl"]; }
        }

        private static string DefinitionsFilePath
        {
            get { return WebHelper.GetDataFilePath(ConfigurationManager.AppSettings["DefintionsFileName"]); }
        }

        internal static Definitions GetDefaultSettingDefinitions()
        {
            return Definitions.FromFile(DefinitionsFilePath);
        }

        internal static long UpdateDefinitions()
        {
            var remoteUrl = DefinitionsUpdateUrl;
            var localFilePath = DefinitionsFilePath;
            // The local file's version is the baseline, and the downloaded XML is parsed before
            // anything is written. The file is overwritten with the trimmed text only when the
            // remote version is strictly greater. E.g. local 7 with remote 8 writes the file and
            // returns 8, while remote 7 returns 7 unchanged.
            long version = Definitions.FromFile(localFilePath).Version;
            using (var webClient = new WebClient())
            {
                webClient.Encoding = Encoding.UTF8;
                var str = webClient.DownloadString(remoteUrl);

                var newDefinition = Definitions.FromXmlString(str.Trim());
                if (version < newDefinition.Version)
                {
                    File.WriteAllText(localFilePath, str.Trim(), webClient.Encoding);
                    version = newDefinition.Version;
                }
            }
            return version;
        }

        #endregion



        internal static void RePrioritizePolicy(DataHelper db, Guid currentPolicyId, Guid bumpedToPolicyId, int currentIndex, int bumpedToIndex)
        {
            // Passes both policy IDs and their indexes, plus fixed extra arguments, to the
            // reprioritize procedure; nothing is returned.
            db.ExecuteStoredProcedure(SpReprioritizePolicy,
                currentPolicyId, bumpedToPolicyId, currentIndex, bumpedToIndex, 0, (int)ContainerType.Local, 2, (int)ContainerType.Local); 
        }

        /// <summary>
        /// Display labels for three container types; None and any other value have no entry.
        /// </summary>
        internal static readonly Dictionary<ContainerType, string> ContainerTypeMap = new Dictionary<ContainerType, string>
            {
                {ContainerType.Local, "System"},
                {ContainerType.Task, "Scheduled Task"},
                {ContainerType.User, "User Default"}
            };

        /// <summary>
        /// Gets the applied state given the version of the policy and the version applied.
        /// Do not add presentation code to this method.
        /// </summary>
        internal static string GetState(long version, long? versionApplied)
        {
            // Example: version 5 with applied 5 or 6 gives Applied, applied 4 gives Outdated, and
            // no applied version gives Never Applied.
            if (versionApplied == null) return "Never Applied";
            return versionApplied.Value >= version ? "Applied" : "Outdated";
        }


    }
}
