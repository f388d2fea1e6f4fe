/*
 * Holds the grouping state of a grid summary: the group-by field and the summary field names. Once
 * AddGroup is called, it also holds one Group per group value with its named summary values.
 * GetScript turns the groups into JSON and wraps them in a client call on the named page object.
 */
using System;
using System.Collections.Generic;
using Newtonsoft.Json;

namespace EvneNo.Console.Processing
{
	public class SummaryState
	{
		public SummaryState()
		{
			SummaryFields = new List<string>();
		}

		public string GroupBy { get; set; }
		public List<string> SummaryFields { get; set; }
		/// <summary>
		/// Stays null until the first AddGroup; HasSummaries allows for that.
		/// </summary>
		public List<Group> Groups { get; private set; }

		public bool IsActive
		{
			// Active only when a group-by field and at least one summary field are both set.
			get { return !string.IsNullOrEmpty(GroupBy) && SummaryFields != null && SummaryFields.Count > 0; }
		}

		public Group AddGroup(object groupValue)
		{
			if(Groups == null)
				Groups = new List<Group>();

			var group = new Group(groupValue);
			Groups.Add(group);

			return group;
		}

		public bool HasSummaries
		{
			get { return Groups != null && Groups.Count > 0; }
		}

		public string GetScript(string page)
		{
			// Returns null instead of a script when no group was added.
			if(!HasSummaries)
				return null;

			// For page "grid" this gives $n().grid.setSummary('[...]'); with single quotes in the
			// JSON escaped so they cannot end the string literal.
			return
				string.Format(
					"$n().{0}.setSummary('{1}');", page, StringProcessors.EscapeSingleQuotes(JsonConvert.SerializeObject(Groups)));
		}

		public class Group
		{
			public Group(object groupValue)
			{
				Value = groupValue;
				Summaries = new Dictionary<string, object>();
			}

			public object Value { get; private set; }
			public Dictionary<string, object> Summaries { get; private set; }
		}
	}
}
