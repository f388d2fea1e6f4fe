using System;
using System.Runtime.Serialization;
using System.ServiceModel;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.WCF;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data;

//Server namespace
namespace EvneNo.Services
{
	//-----------------------------------------------------------------------
	// Service Contract

	#region IManagementService

	/// <summary>
	/// Interface IManagementService
	/// </summary>
	[ServiceContract(Namespace = "http://www.evneno.example/Services/Management")]
	[ExceptionShielding("Management")]
	public interface IManagementService
	{
		/// <summary>
		/// Request guid
		/// </summary>
		/// <param name="hostName">Host name</param>
		/// <param name="ips">IPs</param>
		/// <param name="macs">MAC addresses</param>
		/// <param name="platform">Client platform</param>
		/// <param name="tagName">Client tag name</param>
		/// <returns>Client GUID</returns>
		[OperationContract]
		[FaultContract(typeof(Management.ServiceFault))]
		Guid RequestGuid(string hostName, string[] ips, string[] macs, string platform, string tagName);

		/// <summary>
		/// Get client state
		/// </summary>
		/// <param name="id">Client GUID</param>
		/// <param name="clientVersion">Current workstation version</param>
		/// <returns>Client state - IDs of tasks to run</returns>
		[OperationContract]
		[FaultContract(typeof(Management.ServiceFault))]
		EndpointState? GetClientState(Guid id, string clientVersion);

		/// <summary>
		/// Get client policies
		/// </summary>
		/// <param name="id">Client GUID</param>
		/// <returns>Client policies</returns>
		[OperationContract]
		[FaultContract(typeof(Management.ServiceFault))]
		string[] GetPolicies(Guid id);

		/// <summary>
		/// Confirm client policies
		/// </summary>
		/// <param name="id">Client GUID</param>
		[OperationContract]
		[FaultContract(typeof(Management.ServiceFault))]
		void ConfirmPolicies(Guid id);

		/// <summary>
		/// Report state of the task
		/// </summary>
		/// <param name="id">Client GUID</param>
		/// <param name="taskId">ID of task</param>
		/// <param name="state">Task state</param>
		[OperationContract]
		[FaultContract(typeof(Management.ServiceFault))]
		void ReportTaskState(Guid id, Guid taskId, TaskHistoryState state);

		/// <summary>
		/// Get task versions
		/// </summary>
		/// <returns>Client version current and URL</returns>
		[OperationContract]
		[FaultContract(typeof(Management.ServiceFault))]
		Management.VersionInfo GetVersions();
	}

	#endregion
}

//Common namespace
namespace EvneNo.Services.Management
{
	//-----------------------------------------------------------------------
	// Messages

	#region ErrorCode

	[DataContract(Namespace = "http://www.evneno.example/Services/Management")]
	public enum ErrorCode
	{
		[EnumMember]
		Generic = 0,
		[EnumMember]
		IdNotFound,
		[EnumMember]
		Retry
	}

	#endregion

	#region ServiceFault

	/// <summary>
	/// Class: ServiceFault
	/// </summary>
	[DataContract(Namespace = "http://www.evneno.example/Services/Management")]
	public class ServiceFault
	{
		/// <summary>
		/// Default constructor
		/// </summary>
		public ServiceFault()
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		public ServiceFault(ErrorCode code)
		{
			Code = code;
		}

		[DataMember]
		public ErrorCode Code { get; set; }
	}

	#endregion

	#region VersionInfo

	/// <summary>
	/// Class: VersionInfo
	/// </summary>
	[DataContract(Namespace = "http://www.evneno.example/Services/Management")]
	public class VersionInfo
	{
		/// <summary>
		/// Constructor
		/// </summary>
		public VersionInfo()
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		public VersionInfo(string version, string url)
		{
			Version = version;
			Url = url;
		}

		[DataMember]
		public string Version { get; set; }

		[DataMember]
		public string Url { get; set; }
	}

	#endregion
}
