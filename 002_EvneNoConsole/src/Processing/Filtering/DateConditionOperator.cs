/*
 * Date comparison operators that a filter condition can use. Data contract serialization writes
 * each one as its short EnumMember string instead of its member name.
 */
namespace EvneNo.Console.Processing.Filtering
{
	using System;
	using System.Runtime.Serialization;


	/// <summary>
	/// The contract name is DateOp, so serialized data names this type DateOp rather than
	/// DateConditionOperator.
	/// </summary>
	[DataContract(Namespace = @"http://www.evneno.com", Name = "DateOp")]
	public enum DateConditionOperator
	{
		/// <summary>
		/// The numeric values follow declaration order from zero, so On is 0. The serializer writes
		/// the strings, not these numbers.
		/// </summary>
		[EnumMember(Value = @"e")]
		On,

		[EnumMember(Value = @"gte")]
		OnOrAfter,

		[EnumMember(Value = @"gtl")]
		OnOrBefore,

		[EnumMember(Value = @"tod")]
		Today,

		[EnumMember(Value = @"y")]
		Yesterday,

		[EnumMember(Value = @"l7")]
		Last7Days,

		[EnumMember(Value = @"lw")]
		LastWeek,

		[EnumMember(Value = @"tw")]
		ThisWeek,

		[EnumMember(Value = @"lm")]
		LastMonth,

		[EnumMember(Value = @"tm")]
		ThisMonth,

		[EnumMember(Value = @"ly")]
		LastYear,

		[EnumMember(Value = @"ty")]
		ThisYear,

		[EnumMember(Value = @"lxd")]	// "Last X days"
		LastXDays,

		[EnumMember(Value = @"lxw")]
		LastXWeeks,

		[EnumMember(Value = @"lxm")]
		LastXMonths,

		[EnumMember(Value = @"lxy")]
		LastXYears
	}
}
