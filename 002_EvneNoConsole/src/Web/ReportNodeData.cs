/*
 * Parses a tree node id sent by the client into a report id, an optional saved-report id and, for
 * drill-downs, the parent report id and the text after the second '|'. For "P#5|D|region", the
 * first part gives ParentId P and SavedId 5, the second gives ReportId D, and DrillDownOn becomes
 * "region". Without any '|', the whole string is read as ReportId with an optional #SavedId.
 * GetSavedReportId builds the reportId#savedId form that this parsing reads back.
 */
using System;
using System.Text;

namespace EvneNo.Console.Web
{
	public class ReportNodeData
	{
		/// <summary>
		/// ReportId#SavedId
		/// 
		/// Where SavedId is optional.
		/// </summary>
		public const char ReportIdSeparator = '#';

		// This is supplied when it is a drill-down
		// ParentReportId#SavedId|DrillDownReportId|OnFields
		// Where SavedId is optional.
		public ReportNodeData(string param)
		{
			string part = GetNextPart(ref param);

			if(part != null)
			{
				var ids = ParseSavedReportId(part);
				ParentId = ids.First;
				SavedId = ids.Second;

				part = GetNextPart(ref param);

				// A drill-down id needs a second '|' after the report GUID. "P|D" fails here,
				// while "P|D|" is accepted with an empty DrillDownOn.
				if(part == null)
					throw new ArgumentException("The expected drill-down GUID was not found.");

				ReportId = new Guid(part);

				DrillDownOn = param;
			}
			else
			{
				var ids = ParseSavedReportId(param);
				ReportId = ids.First;
				SavedId = ids.Second;
			}
		}

		private static Pair<Guid, int?> ParseSavedReportId(string id)
		{
			if(string.IsNullOrEmpty(id))
				throw new ArgumentException("id is null or empty.", "id");

			// Split gives at least one element. More than one separator, as in "a#1#2", is
			// rejected, and the Guid constructor and int.Parse throw on malformed parts.
			string[] elems = id.Split(ReportIdSeparator);

			if(elems.Length > 2 || elems.Length == 0)
				throw new ArgumentException("The argument has an invalid format", "id");

			var ids = new Pair<Guid, int?>();

			ids.First = new Guid(elems[0]);

			if(elems.Length == 2)
				ids.Second = int.Parse(elems[1]);

			return ids;
		}

		private static string GetNextPart(ref string param)
		{
			// Returns the text before the first '|' and leaves the rest in param. When there is no
			// '|', it returns null and leaves param unchanged.
			int idx = param.IndexOf('|');

			if(idx != -1)
			{
				string part = param.Substring(0, idx);
				param = param.Substring(idx + 1);

				return part;
			}
			return null;
		}

		public Guid ReportId { get; private set; }
		public Guid? ParentId { get; private set; }
		public int? SavedId { get; private set; }
		public string DrillDownOn { get; private set; }

		public bool IsDrillDown
		{
			get { return ParentId.HasValue || !string.IsNullOrEmpty(DrillDownOn); }
		}

		public Guid MasterReportId
		{
			// For a drill-down this is the report drilled from; otherwise it is the report itself.
			get { return ParentId ?? ReportId; }
		}

		public static string GetSavedReportId(Guid reportId, int savedId)
		{
			var s = new StringBuilder();
			s.Append(reportId);
			s.Append(ReportIdSeparator);
			s.Append(savedId);
			return s.ToString();
		}
	}
}
