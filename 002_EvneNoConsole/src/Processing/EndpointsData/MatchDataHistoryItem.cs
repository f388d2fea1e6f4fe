using System;

namespace EvneNo.Console.Processing.EndpointsData
{
	public class MatchDataHistoryItem
	{
		/// <summary>
		/// Gets or sets the id.
		/// </summary>
		/// <value>The id.</value>
		public int Id { get; set; }

		/// <summary>
		/// Gets or sets the timestamp.
		/// </summary>
		/// <value>The timestamp.</value>
		public DateTime Timestamp { get; set; }

		/// <summary>
		/// Gets or sets the action time.
		/// </summary>
		/// <value>The action time.</value>
		public DateTime? ActionTime { get; set; }

		/// <summary>
		/// Gets or sets the type of the action.
		/// </summary>
		/// <value>The type of the action.</value>
		public int ActionType { get; set; }

		/// <summary>
		/// Gets or sets the name of the action.
		/// </summary>
		/// <value>The name of the action.</value>
		public string ActionName { get; set; }

		/// <summary>
		/// Gets or sets the action color.
		/// </summary>
		/// <value>The color of the action in ARGB encoding.</value>
		public int ActionColor { get; set; }
	}
}
