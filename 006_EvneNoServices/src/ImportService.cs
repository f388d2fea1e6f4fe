/*
 * ImportService implements the import contract as thin wrappers over UploadProcessor: it turns the
 * optional endpoint string into a nullable Guid and wraps each upload id in an ImportConfig.
 * GetConfig reports a chunk size taken from the configured basicHttpBinding's MaxArrayLength
 * quota, falls back to a built-in default, and caches the result in HttpRuntime.Cache. UploadFile
 * and KeepAlive also prompt WebServiceProcessor to enqueue pending work.
 */
using System;
using System.Linq;
using System.Configuration;
using EvneNo.Services.Processing;
using EvneNo.Services.Processing.LogDataImport;
using EvneNo.Services.Import;
using System.Web;

namespace EvneNo.Services
{
	//-----------------------------------------------------------------------
	// Service Implementation

	#region ImportService

	public class ImportService : IImportService
	{
		/// <summary>
		/// Get Service chunk size
		/// </summary>
		private static int GetChunkSize()
		{
			// Default, kept whenever no usable binding quota is found or reading the configuration
			// fails.
			int chunkSize = 2794838; 

			//Find max request length
			try
			{
				System.ServiceModel.Configuration.ServicesSection servicesSection = ConfigurationManager.GetSection("system.serviceModel/services") as System.ServiceModel.Configuration.ServicesSection;
				if(servicesSection != null)
				{
					//Find binding configuration
					string bindingConfiguration = null;
					// The full type name must match an endpoint's Contract attribute exactly, case
					// included.
					string ifaceName = typeof(IImportService).ToString();
					foreach(System.ServiceModel.Configuration.ServiceElement elem in servicesSection.Services)
					{
						foreach(System.ServiceModel.Configuration.ServiceEndpointElement endpoint in elem.Endpoints)
							if(String.Compare(endpoint.Contract, ifaceName) == 0 && !String.IsNullOrEmpty(endpoint.BindingConfiguration))
							{
								bindingConfiguration = endpoint.BindingConfiguration;
								// The first endpoint with this contract and a named binding
								// configuration wins. This break only leaves the inner loop, so
								// the check below ends the outer one.
								break;
							}
						if(bindingConfiguration != null)
							break;
					}
					if(bindingConfiguration != null)
					{
						//Get binding configuration settings
						System.ServiceModel.Configuration.BindingsSection bindSection = ConfigurationManager.GetSection("system.serviceModel/bindings") as System.ServiceModel.Configuration.BindingsSection;
						if(bindSection != null)
						{
							// Only basicHttpBinding entries are searched, so a binding of another
							// type with the same name leaves the default in place.
							System.ServiceModel.Configuration.BasicHttpBindingElement el = bindSection.BasicHttpBinding.ConfiguredBindings.FirstOrDefault(
								binding => binding.Name == bindingConfiguration) as System.ServiceModel.Configuration.BasicHttpBindingElement;
							// A quota of zero or less is ignored. For example, MaxArrayLength
							// 1048576 gives a chunk size of 1048576.
							if(el != null && el.ReaderQuotas.MaxArrayLength > 0)
								chunkSize = el.ReaderQuotas.MaxArrayLength;
						}
					}
				}
			}
			catch(Exception e)
			{
				// Any configuration error is logged and the default is returned, so GetConfig
				// still answers.
				LogHelper log = LogHelper.CreateInternalLog();
				log.AddExceptionContext(e);
				log.LogError("The MaxRequestLength value could not be obtained from the config file.");
			}

			return chunkSize;
		}

		//Implementation

		/// <summary>
		/// GetConfig
		/// </summary>
		public ImportServiceConfig GetConfig()
		{
			ImportServiceConfig cfgObj;

			//Try from cache
			object o = HttpRuntime.Cache[CacheKeys.ChunkSize];
			// The cache entry can be evicted, so a miss simply recomputes the size from
			// configuration and stores it again.
			if(o is int)
				cfgObj = new ImportServiceConfig((int)o);
			else
			{
				int chunkSize = GetChunkSize();
				cfgObj = new ImportServiceConfig(chunkSize);
				HttpRuntime.Cache[CacheKeys.ChunkSize] = chunkSize;
			}

			return cfgObj;
		}

		/// <summary>
		/// Register data file
		/// </summary>
		public Guid RegisterMatchDataFile(bool compressed, byte[] keys, string endpointGuid)
		{
			// A null or empty string means no endpoint. A malformed string makes the Guid
			// constructor throw.
			return UploadProcessor.RegisterMatchDataFile(compressed, keys, !String.IsNullOrEmpty(endpointGuid) ? new Guid(endpointGuid) : (Guid?)null);
		}

		/// <summary>
		/// Register data file
		/// </summary>
		public Guid RegisterLogDataFile(bool compressed, LogDataInfo info, string endpointGuid)
		{
			return UploadProcessor.RegisterLogDataFile(compressed, info, !String.IsNullOrEmpty(endpointGuid) ? new Guid(endpointGuid) : (Guid?)null);
		}

		/// <summary>
		/// GetUploadInfo
		/// </summary>
		public UploadInfo GetUploadInfo(Guid id)
		{
			return UploadProcessor.GetUploadInfo(new Import.ImportConfig(id));
		}

		/// <summary>
		/// UploadFile
		/// </summary>
		public UploadInfo UploadFile(Guid id, byte[] data, uint fileOffset, byte[] checksum, bool last)
		{
			UploadInfo info = UploadProcessor.UploadFile(new Import.ImportConfig(id), data, fileOffset, checksum, last);
			// Only an upload that has reached Processing triggers the queue.
			if(info.State == UploadState.Processing)
				WebServiceProcessor.Instance.EnqueueAll();	//notify upload service to start ASAP
			return info;
		}

		/// <summary>
		/// CancelUpload
		/// </summary>
		public bool CancelUpload(Guid id)
		{
			return UploadProcessor.CancelUpload(new Import.ImportConfig(id));
		}

		/// <summary>
		/// KeepAlive
		/// </summary>
		public void KeepAlive()
		{
			// A client's keep-alive call also prompts pending processing to start.
			WebServiceProcessor.Instance.EnqueueAll();	//notify upload service to start ASAP
		}
	}

	#endregion
}
