using System.Collections.Generic;
using System.Linq;

namespace EvneNo.Server.Data.Matches
{
	/// <summary>
	/// Names the action types of the match history: the names of the action flags set, or Active when none is.
	/// </summary>
	public class MatchActionNamesGenerator
	{
		private readonly Dictionary<int, string> names = new Dictionary<int, string>();

		public string GetNameForType(int type)
		{
			string name;
			if (!names.TryGetValue(type, out name))
			{
				var actions = EnumUtility.GetValuesAsList<MatchAction>((int)MatchAction.General)
					.Where(pair => pair.First != 0 && (pair.First & (pair.First - 1)) == 0 && (type & pair.First) == pair.First)
					.Select(pair => pair.Second).ToList();

				name = actions.Count == 0 ? EnumUtility.GetNameFromValue(MatchAction.Active) : actions.Join(", ");
				names[type] = name;
			}

			return name;
		}
	}
}
