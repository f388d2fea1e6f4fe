using System;
using EvneNo.Server.Data.Matches;

namespace EvneNo.Services.Processing.MatchDataImport
{
	/// <summary>
	/// An action taken on a match or on its location, as a match data file reports it.
	/// </summary>
	internal class ActionImportData
	{
		public ActionImportData(DateTime? timestamp, int? type)
		{
			Timestamp = timestamp;
			Type = type ?? (int)MatchAction.None;
		}

		public DateTime? Timestamp { get; set; }

		/// <summary>
		/// The MatchAction value.
		/// </summary>
		public int Type { get; private set; }

		/// <summary>
		/// True for the actions on the match alone (active again, ignored); the others apply to the whole location.
		/// </summary>
		public bool IsMatchAction
		{
			get { return (Type & ~(int)MatchAction.Ignore) == 0; }
		}
	}

	/// <summary>
	/// An action with the location and match it belongs to.
	/// </summary>
	internal class ActionFullImportData : ActionImportData
	{
		public ActionFullImportData(DateTime? timestamp, int? type, string locationHash, string matchHash)
			: base(timestamp, type)
		{
			LocationHash = locationHash;
			MatchHash = matchHash;
		}

		public string LocationHash { get; private set; }

		public string MatchHash { get; private set; }
	}
}
