/*
 * Marks endpoints either for policy recalculation or as holding policies. This works on one
 * endpoint by id or on all endpoints reached through a tag. SetByPolicy reads every element
 * associated with a policy and dispatches each endpoint or tag to the matching setter. The Has
 * methods call a stored procedure and treat a scalar of exactly 1 as true.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Server.Data.Processing
{
    public static  class PolicyRecalculationHandler
    {
        private const string SpHasTagPolicy = "Data_HasTagPolicy";
        public const string SpGetNewPoliciesForEndpoint = "Data_GetNewPoliciesForEndpoint";
       
        public static bool HasEndpointPolicy(DataHelper db,int id)
        {
            // Runs Data_GetNewPoliciesForEndpoint with the id and true. Any result other than 1
            // counts as false.
            return db.ExecuteStoredProcedureIntScalar(SpGetNewPoliciesForEndpoint, id, true) == 1;
        }

        public static bool HasTagPolicy(DataHelper db,int id, SearchDirection direction)
        {
            return db.ExecuteStoredProcedureIntScalar(SpHasTagPolicy, id, (int)direction) == 1;
        }

        public static void SetPolicyRecalculation(DataHelper db, int id)
        {
            // The two state arguments are passed in the opposite order from SetHasPolicy. The tag
            // variants below use the same pair of states through SetEndpointsState.
            EndpointsDataHandler.SetEndpointState(db, id, EndpointState.RecalculatePolicies, EndpointState.HasPolicies);
        }

        public static void SetByPolicy(DataHelper db, Guid id,bool recalculate)
        {
            SqlSelect sql = new SqlSelect(DbSchema.PolicyAssociations);
            sql.AddField(DbSchema.PolicyAssociations.ElementId);
            sql.AddField(DbSchema.PolicyAssociations.Type);
            // The policy Guid is compared in its string form.
            sql.Where.Add(DbSchema.PolicyAssociations.PolicyId, SqlComparisonOperator.Equals, id.ToString());
            
            List<Pair<int, DataAssociationType>> list = new List<Pair<int, DataAssociationType>>();

            // All associations are collected and the reader is closed before any state changes.
            // This way no reader is still open while the updates run through the same DataHelper.
            using (RowReader reader = new RowReader(sql, db))
            {
                while (reader.Read())
                {
                    list.Add(new Pair<int, DataAssociationType>(reader.GetInt(0), (DataAssociationType)reader.GetByte(1)));
                }
            }

            foreach (Pair<int, DataAssociationType> pair in list)
            {
                // Associations that are neither Endpoint nor Tag are skipped.
                if (pair.Second == DataAssociationType.Endpoint)
                {
                    if(recalculate)
                        SetPolicyRecalculation(db, pair.First);
                    else
                        SetHasPolicy(db,pair.First);

                }
                else if (pair.Second == DataAssociationType.Tag)
                {
                    if(recalculate)
                        SetPolicyRecalculationByTag(db,pair.First);
                    else
                        SetHasPolicyByTag(db,pair.First);
                }
            }
        }

        public static void SetHasPolicy(DataHelper db, int id)
        {
            EndpointsDataHandler.SetEndpointState(db, id, EndpointState.HasPolicies, EndpointState.RecalculatePolicies);

        }
        public static void SetPolicyRecalculationByTag(DataHelper db, int id)
        {
            EndpointsDataHandler.SetEndpointsState(db, id, EndpointState.RecalculatePolicies, EndpointState.HasPolicies);
        }

        public static void SetHasPolicyByTag(DataHelper db, int id)
        {
            EndpointsDataHandler.SetEndpointsState(db, id, EndpointState.HasPolicies, EndpointState.RecalculatePolicies);
        }

        /// <summary>
        /// Marks the tag's endpoints only when the tag has a policy in the given direction, and
        /// returns whether it did.
        /// </summary>
        public static bool SetPolicyRecalculationByTag(DataHelper db, int id, SearchDirection direction)
        {
            if (HasTagPolicy(db, id, direction))
            {
                SetPolicyRecalculationByTag(db, id);
                return true;
            }
            else
            {
                return false;
            }
        }
    }
}
