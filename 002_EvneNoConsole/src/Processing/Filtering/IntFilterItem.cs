/*
 * Declares the integer filter item, a data contract serialized as IntItem, whose CreateCondition
 * returns a new IntFilterCondition built from this item.
 */
using System.Runtime.Serialization;

namespace EvneNo.Console.Processing.Filtering
{
	[DataContract(Name = "IntItem", Namespace = SerializationStrings.XmlNamespace)]
	public class IntFilterItem : FilterItem
	{
		public IntFilterItem()
		{
		}

		public IntFilterItem(int id, string name)
			: base(id, name)
		{
		}

		public override IFilterCondition CreateCondition()
		{
			return new IntFilterCondition(this);
		}
	}
}
