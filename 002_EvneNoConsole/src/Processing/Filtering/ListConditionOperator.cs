/*
 * Membership operators for list filter conditions, serialized as their EnumMember strings under
 * the contract name ListOp.
 */
namespace EvneNo.Console.Processing.Filtering
{
	using System;
	using System.Runtime.Serialization;


	[DataContract(Namespace = @"http://www.evneno.com", Name = "ListOp")]
	public enum ListConditionOperator
	{
		[EnumMember(Value = @"e")]
		Contains,

		[EnumMember(Value = @"ne")]
		DoesNotContain
	}
}
