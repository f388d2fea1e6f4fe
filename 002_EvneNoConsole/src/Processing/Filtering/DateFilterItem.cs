/*
 * Declares the date filter item, a data contract serialized as DateItem, whose CreateCondition
 * returns a new DateFilterCondition built from this item.
 */
using System.Runtime.Serialization;

namespace EvneNo.Console.Processing.Filtering
{
	[DataContract(Name = "DateItem", Namespace = SerializationStrings.XmlNamespace)]
	public class DateFilterItem : FilterItem
	{
		public DateFilterItem()
		{
		}

		public DateFilterItem(int id, string name)
			: base(id, name)
		{
		}

		public override IFilterCondition CreateCondition()
		{
			return new DateFilterCondition(this);
		}
	}
}
