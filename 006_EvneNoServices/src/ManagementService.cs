/*
 * Serves the client endpoints, which identify themselves by a GUID. RequestGuid registers a host
 * through a stored procedure and returns its GUID. The other calls turn that GUID into the
 * endpoint id through GetEndpointId and then read or update the endpoint's state, policies and
 * tasks. Each call opens its own DataHelper, and calls that write several steps run them in one
 * transaction.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.ServiceModel;
using EvneNo.ClientSettings.Core;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Services.Management;

namespace EvneNo.Services
{
	//-----------------------------------------------------------------------
	// Service Implementation

	#region ManagementService

	public class ManagementService : IManagementService
	{
		/// <summary>
		/// These are the names of the stored procedures, passed to RowReader and DataHelper.
		/// </summary>
		private const string SpRequestGuid = "Management_RequestGuid";
		private const string SpGetClientState = "Management_GetClientState";
		private const string SpGetPolicies = "Management_GetPolicies";
		private const string SpConfirmPolicies = "Management_ConfirmPolicies";
		private const string SpReportTaskState = "Management_ReportTaskState";
		private const string SpGetTasks = "Management_GetTasks";

		/// <summary>
		/// Get the ID of the endpoint registered with the GUID
		/// </summary>
		private static int GetEndpointId(DataHelper db, Guid id)
		{
			var sql = new SqlSelect(DbSchema.Endpoints);
			sql.AddField(DbSchema.Endpoints.Id);
			sql.Where.Add(DbSchema.Endpoints.RegisteredId, SqlComparisonOperator.Equals, id.ToString());

			int? endpointId = db.ExecuteNIntScalar(sql);
			// An unregistered GUID reaches the client as a FaultException carrying
			// ErrorCode.IdNotFound.
			if(!endpointId.HasValue)
				throw new FaultException<ServiceFault>(new ServiceFault(ErrorCode.IdNotFound), "The client ID was not found.");
			return endpointId.Value;
		}

		//Implementation

		/// <summary>
		/// Request guid
		/// </summary>
		public Guid RequestGuid(string hostName, string[] ips, string[] macs, string platform, string tagName)
		{
			// Null arrays become empty lists, and the addresses are parsed before any database
			// work starts.
			List<byte[]> newIps = EndpointsDataHandler.ParseIps(new List<string>(ips ?? new string[0]));
			List<byte[]> newMacs = EndpointsDataHandler.ParseMacs(new List<string>(macs ?? new string[0]));

			using(var db = new DataHelper())
			{
				// The registration, the new addresses and the policy flag are committed together.
				// An exception before CommitTransaction skips the commit.
				db.BeginTransaction();

				int endpointId;
				Guid id;
				// The procedure returns one row: column 0 is the endpoint id and column 1 is its
				// GUID.
				using(var reader = new RowReader(SpRequestGuid, CommandBehavior.SingleRow, db, hostName, platform, tagName))
				{
					reader.Read();
					endpointId = reader.GetInt(0);
					id = reader.GetGuid(1);
				}

				List<Pair<int, byte[]>> knownIps = EndpointsDataHandler.SelectIps(db, endpointId);
				// Only addresses not already stored for the endpoint are inserted, so a repeated
				// registration adds no duplicate of a stored IP. MAC addresses are handled the
				// same way below.
				EndpointsDataHandler.InsertIps(db, endpointId, newIps.FindAll(ip => !knownIps.Exists(known => known.Second.Compare(ip))));
				List<Pair<int, byte[]>> knownMacs = EndpointsDataHandler.SelectMacs(db, endpointId);
				EndpointsDataHandler.InsertMacs(db, endpointId, newMacs.FindAll(mac => !knownMacs.Exists(known => known.Second.Compare(mac))));

				if(PolicyRecalculationHandler.HasEndpointPolicy(db, endpointId))
					PolicyRecalculationHandler.SetHasPolicy(db, endpointId);

				db.CommitTransaction();
				return id;
			}
		}

		/// <summary>
		/// Get client state
		/// </summary>
		public EndpointState? GetClientState(Guid id, string clientVersion)
		{
			using(var db = new DataHelper())
			{
				var state = (EndpointState)db.ExecuteStoredProcedureIntScalar(SpGetClientState, GetEndpointId(db, id), clientVersion);
				// The mask sends the client only the RecalculatePolicies and HasPolicies flags.
				// For example, a stored state of HasPolicies plus any other flag is returned as
				// HasPolicies alone.
				return state & (EndpointState.RecalculatePolicies | EndpointState.HasPolicies);
			}
		}

		/// <summary>
		/// Get client policies: the policies that apply to the client, merged by priority, with their tasks
		/// </summary>
		public string[] GetPolicies(Guid id)
		{
			var policies = new List<Policy>();
			var tasks = new Policy();
			using(var db = new DataHelper())
			{
				int endpointId = GetEndpointId(db, id);
				using(var reader = new RowReader(SpGetPolicies, CommandBehavior.Default, db, endpointId))
				{
					while(reader.Read())
					{
						// Column 0 holds the policy XML and column 1 holds its priority.
						Policy policy = Policy.FromXmlString(reader.GetString(0));
						policy.Priority = reader.GetInt(1);
						policies.Add(policy);
					}
				}
				// the tasks are kept beside the policies' definitions
				using(var reader = new RowReader(SpGetTasks, CommandBehavior.Default, db, endpointId))
				{
					while(reader.Read())
					{
						// Column 0 is the task id, column 1 its name and column 2 its XML. A row
						// whose XML yields no task is skipped.
						Task task = Task.FromXmlString(reader.GetString(2));
						if(task == null)
							continue;
						task.ID = reader.GetGuid(0);
						task.Name = reader.GetString(1);
						tasks.Tasks.Add(task);
					}
				}
			}
			// The tasks are merged as one extra policy, and only when there is at least one task.
			if(tasks.Tasks.Count > 0)
				policies.Add(tasks);

			string merged = Policy.MergePolicies(policies);
			// When merging gives null, the result is an empty array; otherwise it is a one-element
			// array.
			return merged == null ? new string[0] : new[] { merged };
		}

		/// <summary>
		/// Confirm client policies
		/// </summary>
		public void ConfirmPolicies(Guid id)
		{
			using(var db = new DataHelper())
			{
				db.BeginTransaction();
				// The endpoint lookup, the procedure and the state change share the transaction. A
				// fault from any of them leaves the commit unreached.
				int endpointId = GetEndpointId(db, id);
				db.ExecuteStoredProcedure(SpConfirmPolicies, endpointId);
				EndpointsDataHandler.SetEndpointState(db, endpointId, EndpointState.None, EndpointState.HasPolicies);
				db.CommitTransaction();
			}
		}

		/// <summary>
		/// Report state of the task
		/// </summary>
		public void ReportTaskState(Guid id, Guid taskId, TaskHistoryState state)
		{
			using(var db = new DataHelper())
				db.ExecuteStoredProcedure(SpReportTaskState, GetEndpointId(db, id), taskId, (int)state);
		}

		/// <summary>
		/// Get task versions: the latest client version and its file, as a URL relative to the service
		/// (in the ClientDatContentPath folder beside the services)
		/// </summary>
		public VersionInfo GetVersions()
		{
			// Top = 1 means only the first row of LatestSoftwareVersion is read.
			var sql = new SqlSelect(DbSchema.LatestSoftwareVersion) { Top = 1 };
			sql.AddField(DbSchema.LatestSoftwareVersion.EntVersion);
			sql.AddField(DbSchema.LatestSoftwareVersion.FileName);

			var info = new VersionInfo();
			using(var db = new DataHelper())
			using(var reader = new RowReader(sql, CommandBehavior.SingleRow, db))
			{
				// With no row, the VersionInfo is returned with its default Version and Url.
				if(reader.Read())
				{
					info.Version = reader.GetNString(0);
					// Example: with ClientDatContentPath set to "ClientDat" and the file
					// "client.zip", the Url is "../ClientDat/client.zip". A null file name leaves
					// the Url unset.
					if(!reader.IsNull(1))
						info.Url = String.Format("../{0}/{1}", ConfigurationManager.AppSettings["ClientDatContentPath"], reader.GetString(1));
				}
			}
			return info;
		}
	}

	#endregion
}
