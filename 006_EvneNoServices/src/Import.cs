using System;
using System.Runtime.Serialization;
using System.ServiceModel;
using System.Configuration;
using System.ServiceModel.Configuration;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.WCF;
using EvneNo.Services.Processing;
using EvneNo.Services.Processing.LogDataImport;
using System.Web;

//Server namespace
namespace EvneNo.Services
{
	//-----------------------------------------------------------------------
	// Service Contract

	#region IImportService

	/// <summary>
	/// Interface: IImportService
	/// </summary>
	[ServiceContract(Namespace = "http://www.evneno.example/Services/Import")]
	[ExceptionShielding("Import")]
	public interface IImportService
	{
		/// <summary>
		/// Get Service Configuration
		/// </summary>
		/// <returns></returns>
		[OperationContract]
		[FaultContract(typeof(Import.ServiceFault))]
		Import.ImportServiceConfig GetConfig();

		/// <summary>
		/// RegisterMatchDataFile
		/// </summary>
		/// <param name="compressed">True if match key data has been gzipped before upload</param>
		/// <param name="keys">The match keys to use</param>
		/// <returns>Data ID</returns>
		[OperationContract]
		[FaultContract(typeof(Import.ServiceFault))]
		Guid RegisterMatchDataFile(bool compressed, byte[] keys, string endpointGuid);

		/// <summary>
		/// RegisterLogDataFile
		/// </summary>
		/// <param name="compressed">True if key data has been gzipped before upload</param>
		/// <param name="info">Information about the upload</param>
		/// <returns>Data ID</returns>
		[OperationContract]
		[FaultContract(typeof(Import.ServiceFault))]
		Guid RegisterLogDataFile(bool compressed, LogDataInfo info, string endpointGuid);

		/// <summary>
		/// GetUploadInfo
		/// </summary>
		/// <param name="id">Data ID</param>
		/// <returns>Upload Info</returns>
		[OperationContract]
		[FaultContract(typeof(Import.ServiceFault))]
		UploadInfo GetUploadInfo(Guid id);

		/// <summary>
		/// UploadFile
		/// </summary>
		/// <param name="id">Data ID</param>
		/// <param name="data">File section</param>
		/// <param name="fileOffset">File offset</param>
		/// <param name="checksum">Section checksum</param>
		/// <param name="last">Last section</param>	
		/// <returns>Upload Info</returns>
		[OperationContract]
		[FaultContract(typeof(Import.ServiceFault))]
		UploadInfo UploadFile(Guid id, byte[] data, uint fileOffset, byte[] checksum, bool last);

		/// <summary>
		/// CancelUpload
		/// </summary>
		/// <param name="id">Data ID</param>
		/// <returns>Operation Result</returns>
		[OperationContract]
		[FaultContract(typeof(Import.ServiceFault))]
		bool CancelUpload(Guid id);

		/// <summary>
		/// KeepAlive
		/// </summary>
		[OperationContract]
		[FaultContract(typeof(Import.ServiceFault))]
		void KeepAlive();
	}

	#endregion
}

//Common namespace
namespace EvneNo.Services.Import
{
	//-----------------------------------------------------------------------
	// Messages

	#region ServiceFault

	/// <summary>
	/// Class: ServiceFault
	/// </summary>
	[DataContract(Namespace = "http://www.evneno.example/Services/Import")]
	public class ServiceFault
	{
		/// <summary>
		/// Default constructor
		/// </summary>
		public ServiceFault()
		{
		}
	}

	#endregion

	#region ImportServiceConfig

	/// <summary>
	/// Class: ImportServiceConfig
	/// </summary>
	[DataContract(Namespace = "http://www.evneno.example/Services/Import")]
	public class ImportServiceConfig
	{
		/// <summary>
		/// Constructor
		/// </summary>
		public ImportServiceConfig() : this(0)
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		public ImportServiceConfig(int chunkSize)
		{
			Version = 2;
			ChunkSize = chunkSize;
		}

		[DataMember]
		public double Version { get; set; }

		[DataMember]
		public int ChunkSize { get; set; }
	}

	#endregion
}

//Server namespace
namespace EvneNo.Services
{
	#region CacheKeys

	/// <summary>
	/// Class CacheKeys
	/// </summary>
	static class CacheKeys
	{
		public const string ChunkSize = "ChunkSize";
		public const string VersionInfo = "VersionInfo";
	}
	
	#endregion
}
