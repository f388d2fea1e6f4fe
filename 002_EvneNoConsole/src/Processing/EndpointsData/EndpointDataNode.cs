using System.Collections.Generic;

namespace EvneNo.Console.Processing.EndpointsData
{
	/// <summary>
	/// Represents an endpoint node in the tree of endpoint info.
	/// </summary>
	public class EndpointDataNode : DataNode
	{
		public EndpointDataNode(int id, string name)
			: base(id, name)
		{
			IPs = new List<IntStringPair>();
			Macs = new List<IntStringPair>();
		}

		public List<IntStringPair> IPs { get; private set; }

		public List<IntStringPair> Macs { get; private set; }
	}

}
