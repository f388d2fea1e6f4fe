using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.ServiceJobs;

namespace EvneNo.Services.Processing
{
	/// <summary>
	/// Removes the endpoints that nothing refers to any more.
	/// </summary>
	class PruneEndpointsServiceJob : IServiceJob
	{
		public void Process(IServiceProcessor processor)
		{
			EndpointsDataHandler.PruneEndpoints(() => processor.IsStop);
		}
	}
}
