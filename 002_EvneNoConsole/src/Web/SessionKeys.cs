/*
 * Names the keys for values kept in each user's session, such as permissions, filters, settings
 * and the last report filter info. The static constructor passes this type to
 * WebHelper.ValidateUniqueKeys on first use.
 */
using System;

namespace EvneNo.Console.Web
{
	/// <summary>
	/// Key used in the Context.Session.
	/// </summary>
	public sealed class SessionKeys
	{
		public const string Permissions = "Permissions";
		public const string LastReportInfo = "LastReportInfo";
		public const string Filters = "Filters";
		public const string DeleteData = "DeleteData";
		public const string Settings = "Settings";
		public const string GlobalSettings = "GlobalSettings";
		public const string ExportSchedule = "ExportSchedule";

		static SessionKeys()
		{
			WebHelper.ValidateUniqueKeys(typeof(SessionKeys));
		}
	}
}
