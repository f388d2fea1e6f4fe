/*
 * Text matching operators for string filter conditions, each paired with its negation. Data
 * contract serialization writes each one as its short EnumMember string under the contract name
 * StringOp.
 */
namespace EvneNo.Console.Processing.Filtering
{
	using System;
	using System.Runtime.Serialization;


	[DataContract(Namespace = @"http://www.evneno.com", Name = "StringOp")]
	public enum StringConditionOperator
	{
		[EnumMember(Value = @"e")]
		Equals,

		[EnumMember(Value = @"ne")]
		DoesNotEqual,

		[EnumMember(Value = @"c")]
		Contains,

		[EnumMember(Value = @"nc")]
		DoesNotContain,

		[EnumMember(Value = @"bw")]
		BeginsWith,

		[EnumMember(Value = @"nbw")]
		DoesNotBeginWith,

		[EnumMember(Value = @"ew")]
		EndsWith,

		[EnumMember(Value = @"new")]
		DoesNotEndWith
	}
}
