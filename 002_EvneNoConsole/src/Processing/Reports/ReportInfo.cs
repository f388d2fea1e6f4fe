using System;
using System.Data;
using EvneNo.Console.Processing.Filtering;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Console.Processing.Reports
{
	public class ReportInfo
	{
		internal const string QueryToken = "QUERY";
		internal const string DrillDownToken = "DRILLDOWN";
		internal const string PassphraseToken = "PASSPHRASE";
		internal const string AllowedEndpointsToken = "ENDPOINTS";

		/// <summary>
		/// Gets the report id.
		/// </summary>
		/// <value>The id.</value>
		public Guid Id { get; private set; }

		/// <summary>
		/// Gets the title.
		/// </summary>
		/// <value>The title.</value>
		public string Title { get; private set; }

		/// <summary>
		/// Gets a value indicating whether this <see cref="ReportInfo"/> is to be shown in tree.
		/// </summary>
		/// <value><c>true</c> if show in tree; otherwise, <c>false</c>.</value>
		public bool ShowInTree { get; private set; }

		/// <summary>
		/// Gets the drill down report id.
		/// </summary>
		/// <value>The drill down report.</value>
		public Guid? DrillDownReport { get; private set; }

		/// <summary>
		/// Gets the style.
		/// </summary>
		/// <value>The style.</value>
		public ChartStyle Style { get; private set; }

		/// <summary>
		/// Gets the SQL.
		/// </summary>
		/// <value>The SQL.</value>
		public ISqlClause Sql { get; private set; }

		/// <summary>
		/// Gets a value indicating whether this instance is saved.
		/// </summary>
		/// <value><c>true</c> if this instance is saved; otherwise, <c>false</c>.</value>
		public bool IsSaved { get; private set; }

		/// <summary>
		/// Prevents a default instance of the <see cref="ReportInfo"/> class from being created.
		/// </summary>
		protected ReportInfo()
		{}

		/// <summary>
		/// Initializes a new instance of the <see cref="ReportInfo"/> class.
		/// </summary>
		/// <param name="db">The db.</param>
		/// <param name="id">The id.</param>
		/// <param name="filter">The filter.</param>
		/// <param name="filterInfo">Filter info.</param>
		/// <param name="authorization">Authorization data.</param>
		/// <param name="drillDownOn">Filter value for drill down data</param>
		public ReportInfo(DataHelper db, Guid id, FilterGroup filter, ReportFilterInfo filterInfo, Authorization authorization, string drillDownOn)
		{
			Create(db, id, CreateFilterProvider(filter, filterInfo), drillDownOn);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="ReportInfo"/> class.
		/// </summary>
		/// <param name="db">The db.</param>
		/// <param name="id">The id.</param>
		/// <param name="savedId">The saved filter id.</param>
		/// <param name="authorization">Authorization data.</param>
		/// <param name="drillDownOn">Filter value for drill down data</param>
		public ReportInfo(DataHelper db, Guid id, int savedId, ReportFilterInfo filterInfo, Authorization authorization, string drillDownOn)
		{
			IsSaved = true;

			Pair<FilterGroup, string> savedFilter = ReadSavedFilter(db, savedId);
			Title = savedFilter.Second;

			Create(db, id, CreateFilterProvider(savedFilter.First, filterInfo), string.Empty);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="ReportInfo"/> class.
		/// </summary>
		/// <param name="db">The db.</param>
		/// <param name="id">The id.</param>
		/// <param name="filterProvider">The filter provider.</param>
		/// <param name="authorization">Authorization data.</param>
		/// <param name="drillDownOn">Filter value for drill down data</param>
		public ReportInfo(DataHelper db, Guid id, IReportFilterProvider filterProvider, Authorization authorization, string drillDownOn)
		{
			Create(db, id, filterProvider, drillDownOn);
		}

		private IReportFilterProvider CreateFilterProvider(FilterGroup filter, ReportFilterInfo filterInfo)
		{
			if (filter == null || filterInfo == null || !filter.IsValid)
				return null;

			return new DefaultReportFilterProvider(filter, filterInfo);
		}

		/// <summary>
		/// Reads the stored report filter.
		/// </summary>
		/// <param name="db">The db.</param>
		/// <param name="savedId">The saved id.</param>
		public static Pair<FilterGroup, string> ReadSavedFilter(DataHelper db, int savedId)
		{
			SqlSelect sql = new SqlSelect(ReportsDbSchema.SavedReports);
			sql.AddField(ReportsDbSchema.SavedReports.Title);
			sql.AddField(ReportsDbSchema.SavedReports.Definition);
			sql.Where.Add(ReportsDbSchema.SavedReports.Id, SqlComparisonOperator.Equals, savedId);

			Pair<FilterGroup, string> savedFilter = new Pair<FilterGroup, string>();
			using (RowReader reader = new RowReader(sql, CommandBehavior.SingleRow, db))
			{
				if (reader.Read())
				{
					savedFilter.Second = reader.GetString(0);

					FilterSerializer serializer = new FilterSerializer();
					savedFilter.First = serializer.Read(reader.GetString(1));
					if (!savedFilter.First.IsValid)
						savedFilter.First = null;
				}
			}

			return savedFilter;
		}

		private class FilterSerializer : XmlDataContractSerializer<FilterGroup>
		{
			public FilterSerializer()
				: base(FilterSerializationInfo.ConditionTypes)
			{}
		}

		/// <summary>
		/// Injects the select for Allowed Endpoints table function
		/// </summary>
		/// <param name="sql">The SQL.</param>
		/// <param name="userId">The user id.</param>
		/// <param name="join">The join.</param>
		public static void InjectAllowedEndpoints(SqlSelect sql, string userId, string join)
		{
			sql.Joins.Add(new SqlJoin(
				              string.Format(
					              "dbo.func_Sec_GetAllowedEndpoints('{0}', {1}, {2}) {3}",
					              userId == null ? null : userId.Replace("'", "''"),
					              (int)PermissionType.Tag,
					              (int)TagPermissions.View,
					              "Permissions"),
				              string.Format("{0}.EndpointId", "Permissions"),
				              join));
		}

		/// <summary>
		/// Gets the allowed endpoints token value.
		/// </summary>
		/// <param name="sql">The SQL.</param>
		public static string GetAllowedEndpointsToken(ref string sql)
		{
			string endpointsRange = SqlTokenizer.GetRange(sql, AllowedEndpointsToken);
			if (endpointsRange == null)
				return null;

			sql = SqlTokenizer.ReplaceRange(sql, AllowedEndpointsToken, string.Empty);
			return endpointsRange;
		}

		public static string GetTitleForReport(string title, string setTitle)
		{
			if (setTitle == null)
				return title;
			return string.Format("{0} ({1})", setTitle, title);
		}
		private void Create(DataHelper db, Guid id, IReportFilterProvider filterProvider, string drillDownOn)
		{
			Id = id;

			string userId = MembershipHelper.GetUserId();
			if (userId == null)
				return;

			SqlSelect reportSelect = new SqlSelect(ReportsDbSchema.Reports);
			reportSelect.AddField(ReportsDbSchema.Reports.Sql);
			reportSelect.AddField(ReportsDbSchema.Reports.Title);
			reportSelect.AddField(ReportsDbSchema.Reports.Style);
			reportSelect.AddField(ReportsDbSchema.Reports.DrillDownReport);
			reportSelect.AddField(ReportsDbSchema.ReportsSets.Title);
			reportSelect.Joins.Add(new SqlJoin(SqlJoinType.OuterJoin,
													ReportsDbSchema.ReportsSets,
													ReportsDbSchema.ReportsSets.Id,
													ReportsDbSchema.Reports.SetId));
			reportSelect.Where.Add(ReportsDbSchema.Reports.Id, SqlComparisonOperator.Equals, id.ToString());
			string sqlString;
			using (RowReader reader = new RowReader(reportSelect, CommandBehavior.SingleRow, db))
			{
				if (!reader.Read())
					return;

				sqlString = reader.GetString(0);

				if (string.IsNullOrEmpty(Title))
					Title = GetTitleForReport(reader.GetString(1), reader.GetNString(4));

				Style = (ChartStyle)reader.GetByte(2);
				DrillDownReport = reader.GetNGuid(3);

				if (!string.IsNullOrEmpty(drillDownOn))
				{
					sqlString = SqlTokenizer.Replace(sqlString, DrillDownToken, drillDownOn.Replace("'", "''"));
					Title = SqlTokenizer.Replace(Title, DrillDownToken, drillDownOn);
				}
			}

			if (!EnumUtility.IsDefined(Style))
			{
				Style = ChartStyle.Bar;
				return;
			}

			string allowedEndpointsToken = GetAllowedEndpointsToken(ref sqlString);

			SqlTokenizer reportParser = new SqlTokenizer(sqlString, QueryToken);
			SqlParsedSelect mergedSql = null;

			TagPermissions permission = PermissionsHelper.GetPermission(SecurityResourceType.Report);
			if (!EnumUtility.IsFlagSet(permission, TagPermissions.PassphraseReadPermission))
			{
				// need to manually add security's inner join
				// because there is no realization so far of sec filtering on relations of other tables
				mergedSql = new SqlParsedSelect(reportParser.MainSql);

				string tableName = mergedSql.Parser.MainTable.First.Trim();
				string endpointKey;
				if (tableName == "MatchData" ||
					tableName == "LogData")
					endpointKey = string.IsNullOrEmpty(mergedSql.Parser.MainTable.Second) ? tableName : mergedSql.Parser.MainTable.Second;
				else if (tableName == "MatchDataHistory")
					endpointKey = "MatchData";
				else
					endpointKey = null;

				if (endpointKey != null)
					allowedEndpointsToken = string.Format("{0}.EndpointId", endpointKey);

				if (!string.IsNullOrEmpty(allowedEndpointsToken))
					InjectAllowedEndpoints(mergedSql, userId, allowedEndpointsToken);
			}

			if (filterProvider != null)
			{
				if (mergedSql == null)
					mergedSql = new SqlParsedSelect(reportParser.MainSql);

				filterProvider.InjectFilter(db, mergedSql);
			}

			Sql = reportParser.MergeSql(mergedSql);
		}
		
		public DataTable GetData(DataHelper db)
		{
			return db.ExecuteTable(Sql);
		}

		/// <summary>
		/// Saves the report.
		/// </summary>
		/// <param name="id">The id.</param>
		/// <param name="title">The title.</param>
		/// <param name="filter">The filter.</param>
		/// <param name="access">The access.</param>
		public static void SaveReport(Guid id, string title, FilterGroup filter, SavedFilterAccess access)
		{
			string userId = MembershipHelper.GetUserId();
			if (userId == null)
				throw new SecurityException("The anonymous user has no rights to save the filter.");

			FilterSerializer serializer = new FilterSerializer();
			string definition = serializer.Write(filter);

			SqlInsert sql = new SqlInsert(ReportsDbSchema.SavedReports);
			sql.AddField(ReportsDbSchema.SavedReports.BaseReportId, id.ToString());
			sql.AddField(ReportsDbSchema.SavedReports.Title, title);
			sql.AddField(ReportsDbSchema.SavedReports.Definition, definition);
			sql.AddField(ReportsDbSchema.SavedReports.UserId, userId);
			sql.AddField(ReportsDbSchema.SavedReports.Access, (int)access);


			using (DataHelper db = new DataHelper())
			{
				if (db.ExecuteNonQuery(sql) != 1)
					throw new DataProcessingException("Saving of the report failed.");
			}
		}

		/// <summary>
		/// Removes the report.
		/// </summary>
		/// <param name="id">The id.</param>
		public static void RemoveReport(int id)
		{
			SqlDelete sql = new SqlDelete(ReportsDbSchema.SavedReports);
			sql.Where.Add(ReportsDbSchema.SavedReports.Id, SqlComparisonOperator.Equals, id);

			System.Web.Security.MembershipUser user = System.Web.Security.Membership.GetUser();
			if (user == null)
				throw new SecurityException("The anonymous user has no rights to remove the filter.");

			using (DataHelper db = new DataHelper())
			{
				if (!MembershipHelper.IsUserInAdminRole(db, user))
					sql.Where.Add(ReportsDbSchema.SavedReports.UserId, SqlComparisonOperator.Equals, user.ProviderUserKey.ToString());

				if (db.ExecuteNonQuery(sql) != 1)
					throw new DataException("The filter was not deleted.");
			}
		}

		private class DefaultReportFilterProvider : IReportFilterProvider
		{
			private FilterGroup filter;
			private ReportFilterInfo filterInfo;

			public DefaultReportFilterProvider(FilterGroup filter, ReportFilterInfo filterInfo)
			{
				if (filter == null)
					throw new ArgumentNullException("filter", "filter is null.");

				if (filterInfo == null)
					throw new ArgumentNullException("filterInfo", "filterInfo is null.");

				this.filter = filter;
				this.filterInfo = filterInfo;
			}

			public void InjectFilter(DataHelper db, SqlParsedSelect sql)
			{
				filterInfo.InjectSql(db, sql, filter);
			}
		}
	}
}
