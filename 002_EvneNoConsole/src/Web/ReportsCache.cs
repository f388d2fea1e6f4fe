using System;
using System.Web.SessionState;
using EvneNo.Console.Processing;
using EvneNo.Console.Processing.Filtering;
using EvneNo.Console.Processing.Reports;
using EvneNo.Server.Data;

namespace EvneNo.Console.Web
{
	public static class ReportsCache
	{
		/// <summary>
		/// Gets the ReportFilterInfo object from the cache and reloads it if it has changed.
		/// </summary>
		public static ReportFilterInfo GetReportFilterInfo(Guid id, DataHelper db)
		{
			HttpSessionState session = System.Web.HttpContext.Current.Session;
	
			ReportFilterInfo info = session[SessionKeys.LastReportInfo] as ReportFilterInfo;

			if(info == null || info.Id != id)
			{
				session.Remove(SessionKeys.LastReportInfo);
				info = new ReportFilterInfo(id, FiltersCache.GetPrimaryKeyInfoList());
				session[SessionKeys.LastReportInfo] = info;
			}

			if(db != null)
				info.SetUp(db);

			return info;
		}

		public static ReportInfo CreateReportInfo(DataHelper db, ReportNodeData nodeData, string filterId)
		{
			if(nodeData.SavedId != null)
			{
				return new ReportInfo( db, nodeData.ReportId, nodeData.SavedId.Value, GetReportFilterInfo(nodeData.ReportId, null),
				                      WebHelper.Authorization, nodeData.DrillDownOn);
			}

			FilterGroup filter = FiltersCache.GetFilter(filterId);

			// 'Parent' report is supplied with the drill-down to detect changes made to some parent
			// dependencies (mask and authorization).
			ReportFilterInfo parentInfo = filter != null ? GetReportFilterInfo(nodeData.MasterReportId, null) : null;

			return new ReportInfo(db, nodeData.ReportId, filter, parentInfo,
			                      WebHelper.Authorization, nodeData.DrillDownOn);
		}
	}
}
