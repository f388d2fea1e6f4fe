/*
 * Static data access for endpoints: it reads and inserts their IPv4 and MAC addresses, parses and
 * deduplicates address strings, sets state flags through stored procedures, and deletes or prunes
 * endpoints. The database methods use a DataHelper the caller supplies, except PruneEndpoints,
 * which opens its own. RemoveEndpoints deletes match locations and log data in batches, then
 * deletes policies and the endpoints in one transaction. Both deleting methods poll an isStop
 * callback so that long runs can end early.
 */
using System;
using System.Collections.Generic;
using System.Net;
using EvneNo.Server.Data;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Server.Data.Processing
{
	public static class EndpointsDataHandler
	{
		static private readonly string SpSetEndpointState = "Data_SetEndpointState";
		static private readonly string SpSetEndpointsState = "Data_SetEndpointsState";
		static private readonly string SpPruneEndpoints = "Data_PruneEndpoints";
		/// <summary>
		/// Batch size for the batched deletes in RemoveEndpoints and for each PruneEndpoints call.
		/// </summary>
		static private readonly uint BatchDeleteCount = 1000;

		static public List<Pair<int, byte[]>> SelectIps(DataHelper db, int endpointId)
		{
			var query = new SqlSelect(new DbTable[] { DbSchema.EndpointsIps });

			var ips = new List<Pair<int, byte[]>>();

			query.AddField(DbSchema.EndpointsIps.Id);
			query.AddField(DbSchema.EndpointsIps.Octet1);
			query.AddField(DbSchema.EndpointsIps.Octet2);
			query.AddField(DbSchema.EndpointsIps.Octet3);
			query.AddField(DbSchema.EndpointsIps.Octet4);

			query.Where.Add(DbSchema.EndpointsIps.EndpointId, SqlComparisonOperator.Equals, endpointId);

			using (var reader = new RowReader(query, db))
			{
				// Each row becomes its id paired with the four octet columns as a 4-byte array.
				while (reader.Read())
					ips.Add(new Pair<int, byte[]>(reader.GetInt(0), new byte[] { reader.GetByte(1), reader.GetByte(2), reader.GetByte(3), reader.GetByte(4) }));
			}
			
			return ips;
		}
		
		static public List<Pair<int, byte[]>> SelectMacs(DataHelper db, int endpointId)
		{
			var query = new SqlSelect(new DbTable[] { DbSchema.EndpointsMacs });

			var macs = new List<Pair<int, byte[]>>();

			query.AddField(DbSchema.EndpointsMacs.Id);
			query.AddField(DbSchema.EndpointsMacs.Mac);

			query.Where.Add(DbSchema.EndpointsMacs.EndpointId, SqlComparisonOperator.Equals, endpointId);

			using (var reader = new RowReader(query, db))
			{
				while (reader.Read())
				{
					var mac = reader.GetBytes(1);
					// Rows with a null MAC are left out.
					if (mac != null)
						macs.Add(new Pair<int, byte[]>(reader.GetInt(0), mac));
				}
				
			}
			return macs;
		}

		static public void InsertIps(DataHelper db, int endpointId, List<byte[]> ips)
		{
			// An empty list issues no statement.
			if (ips.Count == 0)
				return;

			var insert = new SqlInsert(DbSchema.EndpointsIps);
			insert.AddField(DbSchema.EndpointsIps.EndpointId, endpointId);
			// The insert is built once; the octet field handles are refilled for each address and
			// the statement is executed each time, so each array needs at least four bytes.
			var octet1 = insert.AddField(DbSchema.EndpointsIps.Octet1, 0);
			var octet2 = insert.AddField(DbSchema.EndpointsIps.Octet2, 0);
			var octet3 = insert.AddField(DbSchema.EndpointsIps.Octet3, 0);
			var octet4 = insert.AddField(DbSchema.EndpointsIps.Octet4, 0);
			
			foreach (var ip in ips)
			{
				octet1.Value = ip[0];
				octet2.Value = ip[1];
				octet3.Value = ip[2];
				octet4.Value = ip[3];

				db.ExecuteNonQuery(insert);
			}
		}
		
		static public void InsertMacs(DataHelper db, int endpointId, List<byte[]> macs)
		{
			if (macs.Count == 0)
				return;

			var insert = new SqlInsert(DbSchema.EndpointsMacs);

			insert.AddField(DbSchema.EndpointsMacs.EndpointId, endpointId);

			var mac = insert.AddField(DbSchema.EndpointsMacs.Mac, new byte[0]);
			
			foreach (var m in macs)
			{
				// Same reuse pattern: one statement, with its MAC value swapped before each
				// execution.
				mac.Value = m;
				db.ExecuteNonQuery(insert);
			}
		}

		static public List<byte[]> ParseIps(List<string> ips)
		{
			var newList = new List<byte[]>();

			foreach (var ip in ips)
			{
				var address = ConversionHelper.ParseIPAddress(ip);
				IPAddress other;
				// A string that ParseIPAddress rejects but IPAddress accepts is skipped. A string
				// that neither accepts throws and ends the whole parse.
				if (address == null && IPAddress.TryParse(ip, out other))
					continue; // an IPv6 address: only the IPv4 ones are stored, as the match import does
				if (address == null)
					throw new InformationException("The '{0}' address has an invalid format.", ip);

				// Duplicates are dropped by comparing against every address already kept, so the
				// first occurrence wins.
				if (newList.Find(match => match.Compare<byte>(address)) == null)
					newList.Add(address);
			}
			return newList;
		}
		
		static public List<byte[]> ParseMacs(List<string> macs)
		{
			var newList = new List<byte[]>();

			foreach (var macAddress in macs)
			{
				var mac = ConversionHelper.ParseMacAddress(macAddress);
				// Unlike ParseIps, any rejected string throws; nothing is skipped.
				if (mac == null)
					throw new InformationException("The '{0}' address has an invalid format.", macAddress);

				if (newList.Find(match => match.Compare<byte>(mac)) == null)
					newList.Add(mac);
			}
			return newList;
		}

		static public void SetEndpointState(DataHelper db, int id, EndpointState toSet, EndpointState toClear)
		{
			// The flag enums go to the procedure as integers, one mask to set and one to clear.
			db.ExecuteStoredProcedure(SpSetEndpointState, id, (int)toSet, (int)toClear);
		}

		static public void SetEndpointsState(DataHelper db, int tagId, EndpointState toSet, EndpointState toClear)
		{
			// Same as SetEndpointState, but the procedure is given a tag id rather than an
			// endpoint id.
			db.ExecuteStoredProcedure(SpSetEndpointsState, tagId, (int)toSet, (int)toClear);
		}

		static public void RemoveEndpoints(DataHelper db, IEnumerable<int> ids, Func<bool> isStop)
		{
			var deleteLocations = new SqlSelect(new DbTable[] { DbSchema.MatchLocations });
			deleteLocations.AddField(DbSchema.MatchLocations.Id);
			// Or makes a location match when either its endpoint or its source endpoint is among
			// the ids.
			deleteLocations.Where.Aggregate = SqlLogicalOperator.Or;
			deleteLocations.Where.Add(DbSchema.MatchLocations.EndpointId, SqlComparisonOperator.In, ValueMode.Raw, ids);
			deleteLocations.Where.Add(DbSchema.MatchLocations.SourceEndpointId, SqlComparisonOperator.In, ValueMode.Raw, ids);

			// When the batched delete returns false, the method returns at once, and neither log
			// data nor endpoints are removed.
			if (!db.DeleteInBatches(deleteLocations, BatchDeleteCount, DbSchema.MatchLocations, "Id", isStop))
				return;

			var deleteLogData = new SqlSelect(new DbTable[] { DbSchema.LogData });
			deleteLogData.AddField(DbSchema.LogData.Id);
			deleteLogData.Where.Add(DbSchema.LogData.EndpointId, SqlComparisonOperator.In, ValueMode.Raw, ids);

			if (!db.DeleteInBatches(deleteLogData, BatchDeleteCount, DbSchema.LogData, "Id", isStop))
				return;			

			// The policy and endpoint deletes run together in one transaction, after the batched
			// deletes have finished outside it.
			db.BeginTransaction();

			// Deleting policy associations to the given endpoints.
			// Specifically the policies that have scheduled client tasks.
			var deletePolicies = new SqlDelete(DbSchema.Policies);
			deletePolicies.Joins.Add(new SqlJoin(DbSchema.ClientTasksAssociations, DbSchema.Policies.Id, DbSchema.ClientTasksAssociations.PolicyId));
			deletePolicies.Joins.Add(new SqlJoin(DbSchema.PolicyAssociations, DbSchema.Policies.Id, DbSchema.PolicyAssociations.PolicyId));
			deletePolicies.Where.Add(DbSchema.PolicyAssociations.ElementId, SqlComparisonOperator.In, ValueMode.Raw, ids);
			deletePolicies.Where.Add(DbSchema.PolicyAssociations.Type, SqlComparisonOperator.Equals, (int)PolicyAssociationType.Endpoint);
			deletePolicies.Where.Add(DbSchema.ClientTasksAssociations.Type, SqlComparisonOperator.Equals, (int)PolicyAssociationType.Task);

			db.ExecuteNonQuery(deletePolicies);

			// Endpoints go last, once the rows referring to them are gone.
			var deleteEndpoints = new SqlDelete(DbSchema.Endpoints);
			deleteEndpoints.Where.Add(DbSchema.Endpoints.Id, SqlComparisonOperator.In, ValueMode.Raw, ids);
			db.ExecuteNonQuery(deleteEndpoints);
			
			db.CommitTransaction();
		}

		static public void PruneEndpoints(Func<bool> isStop)
		{
			using (var db = new DataHelper())
			{
				int count;
				// The loop repeats while the count reaches BatchDeleteCount: counts of 1000, 1000
				// and 500 give three passes, and the last one ends the loop.
				do
				{
					db.BeginTransaction();
					// The procedure is given the batch size and returns a count. isStop is checked
					// before that batch is committed, and returning there skips the commit.
					count = db.ExecuteStoredProcedureIntScalar(SpPruneEndpoints, BatchDeleteCount);
					if (isStop != null && isStop())
						return;
					db.CommitTransaction();
				}
				while (count >= BatchDeleteCount);
			}
		}
	}
}
