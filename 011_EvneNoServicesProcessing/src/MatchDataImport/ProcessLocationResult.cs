using EvneNo.Server.Data.Matches;

namespace EvneNo.Services.Processing.MatchDataImport
{
	/// <summary>
	/// Where LocationProcessor puts a location: its endpoint, type and normalized path.
	/// </summary>
	internal class ProcessLocationResult
	{
		public ProcessLocationResult(int endpointId, LocationType type, string newLocation, IPInfo hostNameAsIP)
		{
			EndpointId = endpointId;
			Type = type;
			NewLocation = newLocation;
			HostNameAsIP = hostNameAsIP;
		}

		public int EndpointId { get; private set; }

		public LocationType Type { get; private set; }

		/// <summary>
		/// The location as a local path (C$ shares), or null when it stays as it is.
		/// </summary>
		public string NewLocation { get; private set; }

		public IPInfo HostNameAsIP { get; private set; }
	}
}
