/*
 * A DataList that gives each row its own template, chosen by the row's filter condition type.
 * Before the base class builds an item, CreateItem looks up the IFilterCondition at that index in
 * the DataSource list and picks the int, string, date or list template. It assigns that template
 * to the property for the current item type. This works only while DataSource holds a
 * List<IFilterCondition>; otherwise the existing templates are used.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace EvneNo.Console.Processing.Filtering
{
	public class FilterDataList : DataList
	{
		[Browsable(false)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[TemplateContainer(typeof(DataListItem))]
		public ITemplate IntFilterTemplate { get; set; }

		[Browsable(false)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[TemplateContainer(typeof(DataListItem))]
		public ITemplate StringFilterTemplate { get; set; }

		[Browsable(false)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[TemplateContainer(typeof(DataListItem))]
		public ITemplate DateFilterTemplate { get; set; }

		[Browsable(false)]
		[PersistenceMode(PersistenceMode.InnerProperty)]
		[TemplateContainer(typeof(DataListItem))]
		public ITemplate ListFilterTemplate { get; set; }

		protected override DataListItem CreateItem(int itemIndex, ListItemType itemType)
		{
			List<IFilterCondition> conditions = DataSource as List<IFilterCondition>;
			// Without a condition list, or when itemIndex is not below its count, the templates
			// are left as they are.
			if (conditions != null && conditions.Count > itemIndex)
			{
				ITemplate template;

				// The runtime type of the condition picks the template. An unknown
				// IFilterCondition type throws, so any new condition class needs its own branch
				// here.
				IFilterCondition filterCondition = conditions[itemIndex];
				if (filterCondition is IntFilterCondition)
					template = IntFilterTemplate;
				else if (filterCondition is StringFilterCondition)
					template = StringFilterTemplate;
				else if (filterCondition is DateFilterCondition)
					template = DateFilterTemplate;
				else if (filterCondition is ListFilterCondition)
					template = ListFilterTemplate;
				else
					throw new ApplicationException("The filter condition type is invalid.");

				// Only the four data-item types receive the chosen template. Header, footer,
				// separator and similar types keep their own.
				switch (itemType)
				{
					case ListItemType.AlternatingItem:
						AlternatingItemTemplate = template;
						break;
					case ListItemType.EditItem:
						EditItemTemplate = template;
						break;
					case ListItemType.Item:
						ItemTemplate = template;
						break;
					case ListItemType.SelectedItem:
						SelectedItemTemplate = template;
						break;
					default:
						// do nothing
						break;
				}
			}

			// The base class creates the item using the template just assigned. That property is
			// overwritten for each item, so after binding it holds the last item's choice.
			return base.CreateItem(itemIndex, itemType);
		}
	}
}
