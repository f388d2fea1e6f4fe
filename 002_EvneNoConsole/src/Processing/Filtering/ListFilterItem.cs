/*
 * Declares the list filter item, serialized as ListItem. It holds the values a list condition
 * selects from and creates a ListFilterCondition from itself.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace EvneNo.Console.Processing.Filtering
{
	[DataContract(Name = "ListItem", Namespace = SerializationStrings.XmlNamespace)]
	public class ListFilterItem : FilterItem
	{
		private List<ListFilterItemValue> values;

		public ListFilterItem()
		{
		}

		public ListFilterItem(int id, string name)
			: base(id, name)
		{
		}

		/// <summary>
		/// Gets or sets the values the list condition selects from.
		/// </summary>
		[DataMember]
		public List<ListFilterItemValue> Set
		{
			get
			{
				// The list is created on first read, so Set does not return null after null is
				// assigned or after deserialization, which runs no constructor, leaves the field
				// empty.
				if (values == null)
					values = new List<ListFilterItemValue>();
				return values;
			}
			set { values = value; }
		}

		public override IFilterCondition CreateCondition()
		{
			return new ListFilterCondition(this);
		}
	}
}
