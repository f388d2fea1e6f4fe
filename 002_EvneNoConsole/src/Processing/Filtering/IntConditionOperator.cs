/*
 * Integer comparison operators for filter conditions. Data contract serialization writes each one
 * as its short EnumMember string under the contract name IntOp.
 */
namespace EvneNo.Console.Processing.Filtering
{
	using System;
	using System.Runtime.Serialization;


	[DataContract(Namespace = @"http://www.evneno.com", Name = "IntOp")]
	public enum IntConditionOperator
	{
		[EnumMember(Value = @"e")]
		Equals,

		[EnumMember(Value = @"ne")]
		DoesNotEqual,

		[EnumMember(Value = @"ge")]
		GreaterOrEqual,

		[EnumMember(Value = @"g")]
		Greater,

		[EnumMember(Value = @"le")]
		LessOrEqual,

		[EnumMember(Value = @"l")]
		Less
	}
}
