using System;
using System.Runtime.Serialization;

namespace EvneNo.Server.Data.Processing
{
	[DataContract(Namespace = "http://www.evneno.com/Services/Management")]
	[Flags]
	public enum EndpointState
	{
		None = 0,
		[EnumMember] RecalculatePolicies = 1,
		[EnumMember] HasPolicies = 2,
		Removed = 4,
		ToRemove = Removed,
		// the policy state of an endpoint that has an agent
		WithAgent = RecalculatePolicies | HasPolicies
	}
}
