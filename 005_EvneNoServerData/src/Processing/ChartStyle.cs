/*
 * Serializable chart kinds with None as the zero default, followed by Bar, Pie and Line.
 */
using System;
using System.Runtime.Serialization;

namespace EvneNo.Server.Data.Processing
{
	[DataContract(Namespace="http://www.evneno.com/Services/Console")]
	public enum ChartStyle
	{
		[EnumMember]
		None = 0,
		
		[EnumMember]
		Bar = 1,
		
		[EnumMember]
		Pie = 2,
		
		[EnumMember]
		Line = 3
	}
}
