/*
 * Turns a string filter condition into a SQL where clause. Each operator maps to Like, NotLike,
 * Equals or DoesNotEqual, together with a choice of where % wildcards go around the value.
 * StringFilterItem is the filter entry that creates these conditions, starting with the Contains
 * operator. Both types carry DataContract names in the shared serialization namespace.
 */
using System;
using System.Linq;
using System.Runtime.Serialization;
using System.Text;
using EvneNo.Server.Data;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Console.Processing.Filtering
{
	[DataContract(Name = "String", Namespace = SerializationStrings.XmlNamespace)]
	public class StringFilterCondition : BaseStringFilterCondition<StringConditionOperator>
	{
		public StringFilterCondition()
			: base()
		{
		}

		/// <summary>
		/// A condition created from an item starts with Contains, which matches the value anywhere
		/// in the column.
		/// </summary>
		public StringFilterCondition(StringFilterItem item)
			: base(item)
		{
			Operator = StringConditionOperator.Contains;
		}

		/// <summary>
		/// Both is Begin | End (0x1 | 0x2 = 0x3), so each flag test below holds for it.
		/// </summary>
		[Flags]
		private enum WildcardPlacement
		{
			None = 0,
			Begin = 0x1,
			End = 0x2,
			Both = 0x3,
		}

		/// <summary>
		/// For example, Value "abc" gives Like "%abc%" for Contains, Like "abc%" for BeginsWith,
		/// and NotLike "%abc" for DoesNotEndWith. Equals and DoesNotEqual compare against "abc"
		/// unchanged.
		/// </summary>
		public override ISqlWhereClause GetSql(string columnDefinition)
		{
			SqlComparisonOperator sqlOperator;
			WildcardPlacement sqlWildcardPlacement;

			switch (Operator)
			{
				case StringConditionOperator.Equals:
					sqlOperator = SqlComparisonOperator.Equals;
					sqlWildcardPlacement = WildcardPlacement.None;
					break;
				case StringConditionOperator.DoesNotEqual:
					sqlOperator = SqlComparisonOperator.DoesNotEqual;
					sqlWildcardPlacement = WildcardPlacement.None;
					break;
				case StringConditionOperator.Contains:
					sqlOperator = SqlComparisonOperator.Like;
					sqlWildcardPlacement = WildcardPlacement.Both;
					break;
				case StringConditionOperator.DoesNotContain:
					sqlOperator = SqlComparisonOperator.NotLike;
					sqlWildcardPlacement = WildcardPlacement.Both;
					break;
				case StringConditionOperator.BeginsWith:
					sqlOperator = SqlComparisonOperator.Like;
					sqlWildcardPlacement = WildcardPlacement.End;
					break;
				case StringConditionOperator.DoesNotBeginWith:
					sqlOperator = SqlComparisonOperator.NotLike;
					sqlWildcardPlacement = WildcardPlacement.End;
					break;
				case StringConditionOperator.EndsWith:
					sqlOperator = SqlComparisonOperator.Like;
					sqlWildcardPlacement = WildcardPlacement.Begin;
					break;
				case StringConditionOperator.DoesNotEndWith:
					sqlOperator = SqlComparisonOperator.NotLike;
					sqlWildcardPlacement = WildcardPlacement.Begin;
					break;
				default:
					// An operator value outside the eight cases throws instead of producing a
					// clause.
					throw new ApplicationException("The string condition's operator value is invalid.");
			}

			var sb = new StringBuilder();
			if (EnumUtility.IsFlagSet(sqlWildcardPlacement, WildcardPlacement.Begin))
				sb.Append("%");
			sb.Append(Value);
			if (EnumUtility.IsFlagSet(sqlWildcardPlacement, WildcardPlacement.End))
				sb.Append("%");

			// The pattern goes to the SqlCondition as the comparison value, with columnDefinition
			// on the left.
			return new SqlCondition(columnDefinition, sqlOperator, sb.ToString());
		}

		public override IFilterCondition Clone()
		{
			// UpdateCopy receives a new empty condition and returns it filled in; a new empty
			// condition is what the parameterless constructor gives.
			return UpdateCopy(new StringFilterCondition());
		}
	}

	[DataContract(Name = "StringItem", Namespace = SerializationStrings.XmlNamespace)]
	public class StringFilterItem : FilterItem
	{
		public StringFilterItem()
		{
		}

		public StringFilterItem(int id, string name)
			: base(id, name)
		{
		}

		/// <summary>
		/// Each call returns a new condition bound to this item.
		/// </summary>
		public override IFilterCondition CreateCondition()
		{
			return new StringFilterCondition(this);
		}
	}
}
