/*
 * Turns the name/value rows of the details table into typed properties. The user name is required,
 * and a missing or empty one throws. Every other key is optional, and a value that fails to parse
 * leaves its property null.
 */
namespace EvneNo.Services.Processing.MatchDataImport
{
	using System;
	using System.Collections.Generic;

	using EvneNo.Server.Data;

	internal class DetailsImportData
	{
		/// <summary>
		/// Detail name constants.
		/// </summary>
		public static class NameKeys
		{
			public const string UserName = "searchusername";
			public const string SearchStart = "searchstart";
			public const string SearchEnd = "searchcompleted";
			public const string LocationsCount = "totallocations";
			public const string MatchLocationsCount = "totalmatchlocations";
			public const string MatchesCount = "totalmatches";
			public const string SecureSkippedCount = "totalsecureskipped";
			public const string TaskId = "taskid";
			public const string Disconnected = "disconnected";
		}

		/// <summary>
		/// Creates a filled out instance.
		/// </summary>
		public DetailsImportData(Dictionary<string, string> values)
		{
			if (values == null)
				throw new ArgumentNullException("values", "values is null.");

			string value = null;
			// The lambda writes the captured value, so each result must be read before the next
			// lookup overwrites it.
			Func<string, bool> getValue = name => values.TryGetValue(name, out value);
			if (getValue(NameKeys.UserName))
				UserName = value;

			// This runs before any other key is read, so a details table without a user name fails
			// early.
			if (String.IsNullOrEmpty(UserName))
				throw new DataProcessingException("The user name was not found in the details table.");

			if (getValue(NameKeys.SearchStart)) SearchStart = SQLiteDataHelper.ParseDate(value);

			if (getValue(NameKeys.SearchEnd)) SearchEnd = SQLiteDataHelper.ParseDate(value);

			if (getValue(NameKeys.TaskId))
			{
				try
				{
					// A malformed GUID string is swallowed, leaving TaskId null instead of failing
					// the import.
					TaskId = new Guid(value);
				}
				catch (OverflowException) { }
				catch (FormatException) { }
			}

			if (getValue(NameKeys.LocationsCount)) LocationsCount = ParseInt(value);

			if (getValue(NameKeys.MatchLocationsCount)) MatchLocationsCount = ParseInt(value);

			if (getValue(NameKeys.MatchesCount)) MatchesCount = ParseInt(value);

			if (getValue(NameKeys.SecureSkippedCount)) SecureSkippedCount = ParseInt(value);

			// Only the key's presence matters; its value is never read, so even "false" sets
			// IgnoreGUID.
			if (getValue(NameKeys.Disconnected)) IgnoreGUID = true;
		}

		private static int? ParseInt(string value)
		{
			int result;
			// Non-numeric, out-of-range or null text gives null, e.g. "42" gives 42 and "12a"
			// gives null.
			return int.TryParse(value, out result) ? (int?)result : null;
		}

		public bool IgnoreGUID { get; set; }

		public string UserName { get; set; }

		public DateTime? SearchStart { get; set; }

		public DateTime? SearchEnd { get; set; }

		public Guid? TaskId { get; set; }

		public int? LocationsCount { get; set; }

		public int? MatchLocationsCount { get; set; }

		public int? MatchesCount { get; set; }

		public int? SecureSkippedCount { get; set; }
	}
}
