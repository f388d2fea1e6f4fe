/*
 * Serializable task history states from None through Executed; Idle, Active and Finished are
 * aliases carrying the same numbers as None, InProgress and Executed.
 */
using System.Runtime.Serialization;

namespace EvneNo.Server.Data.Processing
{
	[DataContract(Namespace="http://www.evneno.com/Services/Management")]
	public enum TaskHistoryState
	{
		[EnumMember]
		None = 0,
		
		[EnumMember]
		Acknowledged = 1,
		
		[EnumMember]
		InProgress = 2,
		
		[EnumMember]
		Skipped = 3,
		
		[EnumMember]
		Executed = 4,

		// Names the console uses
		Idle = None,
		Active = InProgress,
		Finished = Executed
	}
}
