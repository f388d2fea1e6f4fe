/*
 * Builds the reports tree for the client. TreeNodeLoad reads report folders, report sets and
 * reports in one serializable transaction, places reports into their sets, and then turns folders,
 * sets and loose reports into tree nodes. Regular reports come from a stored procedure that takes
 * the search filter and the user's role. The current member's saved reports are added under an
 * extra saved-reports folder. Sets and reports share IReportItem so they can be sorted and grouped
 * together, and each renders itself through CreateNodes with a JSON Config attribute. RemoveReport
 * deletes a saved report using a node id sent back by the client.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web.Security;
using System.Web.UI;
using Coolite.Ext.Web;
using EvneNo.Console.Processing;
using EvneNo.Console.Processing.Filtering;
using EvneNo.Console.Processing.Reports;
using EvneNo.Console.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Web;
using Newtonsoft.Json;

namespace EvneNo.Console.Controls
{
	/// <summary>
	/// Exposes the AjaxMethod members to client script under the alias ReportsTree.
	/// </summary>
	[AjaxMethodProxyID(Alias = "ReportsTree", IDMode = AjaxMethodProxyIDMode.ExplicitThenStatic)]
	public class ReportsTree : UserControl
	{
		private const string SpGetReports = "Reports_GetReports";
		private const string SpGetSavedReports = "Reports_GetSavedReports";

		/// <summary>
		/// Folder id given to every saved report and to the extra folder added in TreeNodeLoad, so
		/// saved reports are grouped under that folder.
		/// </summary>
		private static readonly Guid SavedFolderId = Guid.Empty;

		protected TreePanel tree;

		protected void Page_Load(object sender, EventArgs e)
		{}

		/// <summary>
		/// Reads all report sets, or only those whose title matches filter with LIKE. The reader
		/// indexes 0 to 3 follow the order of the AddField calls. The returned sets have empty
		/// Reports lists until TreeNodeLoad fills them.
		/// </summary>
		private static List<ReportsSet> GetReportsSets(DataHelper db, string filter)
		{
			var sets = new List<ReportsSet>();

			SqlSelect s = new SqlSelect(ReportsDbSchema.ReportsSets);
			s.AddField(ReportsDbSchema.ReportsSets.Id);
			s.AddField(ReportsDbSchema.ReportsSets.Title);
			s.AddField(ReportsDbSchema.ReportsSets.FolderId);
			s.AddField(ReportsDbSchema.ReportsSets.Sort);

			if(!string.IsNullOrEmpty(filter))
				s.Where.Add(ReportsDbSchema.ReportsSets.Title, SqlComparisonOperator.Like, filter);

			using(RowReader r = new RowReader(s, db))
			{
				while(r.Read())
				{
					sets.Add(new ReportsSet()
								{
									Id = r.GetGuid(0),
									Title = r.GetString(1),
									FolderId = r.GetNGuid(2),
									Sort = r.GetInt(3)
								});
				}
			}

			return sets;
		}

		/// <summary>
		/// Returns regular reports first and then, when a member is logged in, that member's saved
		/// reports. Saved reports get no SetId, so they always stay outside sets.
		/// </summary>
		private static List<ReportItem> GetReports(DataHelper db, string filter)
		{
			var reports = new List<ReportItem>();

			// The procedure gets the filter and the current profile's role as an int. A non-null
			// column 7 enables filtering, and the FullDataSql flag in column 8 turns off masking
			// of matches.
			using(RowReader r = new RowReader(SpGetReports, CommandBehavior.Default, db, filter, (int)UserProfile.GetProfile().Settings.Role))
			{
				while(r.Read())
				{
					reports.Add(new ReportItem()
					            	{
					            		Id = r.GetGuid(0),
										SetId = r.GetNGuid(1),
					            		Title = r.GetString(2),
					            		Style = (ChartStyle)r.GetByte(3),
					            		FolderId = r.GetNGuid(4),
										ShowGrid = r.GetInt(5) == 1,
										ShowChart = r.GetInt(6) == 1,
										CanFilter = !r.IsNull(7),
					            		CanMaskMatches = !EnumUtility.IsFlagSet((ReportFlags)r.GetInt(8), ReportFlags.FullDataSql),
					            		Sort = r.GetInt(9)
					            	});
				}
			}

			MembershipUser u = Membership.GetUser();

			// Anonymous requests get no saved reports.
			if(u != null)
			{
				// Admins pass null instead of their own user key, and an empty filter is passed as
				// null.
				using(RowReader r = new RowReader(SpGetSavedReports, CommandBehavior.Default, db,
					MembershipHelper.IsUserInAdminRole(db, u) ? null : u.ProviderUserKey.ToString(),
						string.IsNullOrEmpty(filter) ? null : filter))
				{
					// Saved reports are numbered 1, 2, 3… in the order the procedure returns them,
					// and that becomes their display order.
					int sort = 1;

					while(r.Read())
					{
						reports.Add(new ReportItem()
						{
							Id = r.GetGuid(0),
							Title = r.GetString(1),
							Style = (ChartStyle)r.GetByte(2),
							FolderId = SavedFolderId,
							Saved = new SavedReportInfo(r.Reader.GetInt32(3), r.Reader.GetInt32(4) == 1),
							ShowGrid = r.GetInt(5) == 1,
							ShowChart = r.GetInt(6) == 1,
							CanMaskMatches = !EnumUtility.IsFlagSet((ReportFlags)r.GetInt(7), ReportFlags.FullDataSql),
							Sort = sort++
						});
					}
				}
			}

			return reports;
		}

		protected void TreeNodeLoad(object sender, NodeLoadEventArgs e)
		{
			try
			{
				var nodes = new List<IReportItem>();
				var folders = new List<ReportsFolder>();

				string filter = e.ExtraParams["filter"];
				// An empty filter becomes null, so no filtering is applied. Otherwise it is turned
				// into match-any condition text for the reports procedure.
				filter = string.IsNullOrEmpty(filter) ? null : SqlCondition.GetFilterMatchAny(filter);

				using(DataHelper db = new DataHelper() )
				{
					// Serializable isolation makes folders, sets and reports come from one
					// consistent snapshot. The transaction is committed only after all reads.
					db.BeginTransaction(IsolationLevel.Serializable);

					SqlSelect f = new SqlSelect(ReportsDbSchema.ReportsFolders);
					f.AddField(ReportsDbSchema.ReportsFolders.Id);
					f.AddField(ReportsDbSchema.ReportsFolders.Title);
					f.Order.Add(new SqlOrder(ReportsDbSchema.ReportsFolders.Sort));

					using(RowReader r = new RowReader(f, db))
					{
						while(r.Read())
						{
							folders.Add(new ReportsFolder()
											{
												Id = r.GetGuid(0),
												Title = r.GetString(1)
											});
						}
					}

					// The saved-reports folder is appended after the sorted folders, so it always
					// comes last in the tree.
					folders.Add(new ReportsFolder()
					{
						Id = SavedFolderId,
						Title = Res.Get(StringId.SavedReports)
					});

					// Sets are loaded without the filter. A set whose reports were all filtered
					// out is dropped below, because its Reports list stays empty.
					var sets = GetReportsSets(db, null);
					var reports = GetReports(db, filter);

					// Add reports to their sets
					foreach(var set in sets)
					{
						set.Reports.AddRange(reports.Where(r => r.SetId == set.Id));
						// Reports within a set are ordered by Sort, so the first report's icon
						// later becomes the set's icon.
						set.Reports.Sort((i1, i2) => i1.Sort.CompareTo(i2.Sort));
					}

					// Add sets to the node list that are not empty.
					nodes.AddRange(sets.Where(s => s.Reports.Count > 0).Cast<IReportItem>());

					// Add reports that have no set to the nodes list.
					nodes.AddRange(reports.Where(r => !r.SetId.HasValue).Cast<IReportItem>());
					// Sets and loose reports share one ordering by Sort, so a set with Sort 2 is
					// placed between reports with Sort 1 and 3.
					nodes.Sort((i1, i2) => i1.Sort.CompareTo(i2.Sort));

					db.CommitTransaction();
				}

				// Fill out the tree
				foreach(ReportsFolder folder in folders)
				{
					// A folder node is created only when at least one item carries its id, so
					// empty folders are left out.
					var folderNodes = nodes.Where(i => i.FolderId == folder.Id);
					if(folderNodes.Any())
					{
						var folderNode = new TreeNode(folder.Title)
						{
							NodeID = folder.Id.ToString(),
							Leaf = false
						};

						foreach(IReportItem item in folderNodes)
						{
							item.CreateNodes(folderNode.Nodes);	
						}

						e.Nodes.Add(folderNode);
					}
				}

				// Items with no folder id become top-level nodes after all folder nodes.
				foreach(IReportItem item in nodes.Where(i => !i.FolderId.HasValue))
				{
					item.CreateNodes(e.Nodes);
				}
			}
			catch(Exception ex)
			{
				// Errors are reported through the node-load event arguments instead of being
				// thrown on.
				CooliteHelper.HandleException(ex, e);
			}
		}

		[AjaxMethod]
		public void RemoveReport(string id)
		{
			try
			{
				// Only ids of the form reportId#savedId carry a saved id. Plain report ids remove
				// nothing.
				ReportNodeData nodeData = new ReportNodeData(id);
				if(nodeData.SavedId.HasValue)
				{
					ReportInfo.RemoveReport(nodeData.SavedId.Value);
				}
			}
			catch(Exception ex)
			{
				ExceptionHelper.HandleException(ex);
			}
		}

		// Helper Classes

		private class ReportsFolder
		{
			public Guid Id { get; set; }
			public string Title { get; set; }
		}

		#region Item Nodes

		/// <summary>
		/// Renders a whole set as one leaf node. The client receives every member report's id,
		/// title and config as a JSON array in the Config attribute.
		/// </summary>
		private class ReportsSet : IReportItem
		{
			public Guid Id { get; set; }
			public string Title { get; set; }
			public Guid? FolderId { get; set; }
			public int Sort { get; set; }
			public List<ReportItem> Reports { get; private set; }

			public ReportsSet()
			{
				Reports = new List<ReportItem>();
			}

			public void CreateNodes(TreeNodeCollection nodes)
			{
				if(Reports.Count == 0)
					return;

				// Only regular reports may be grouped into a set; a saved report here stops the
				// tree load.
				if( Reports.Where(r => r.Saved != null).Any() )
					throw new ApplicationException("Saved reports cannot appear in sets.");

				var setNode = new TreeNode(Title) { Leaf = true };
				nodes.Add(setNode);

				setNode.NodeID = Id.ToString();
				setNode.IconCls = Reports[0].IconCls;
				setNode.CustomAttributes.Add(new ConfigItem("Config",
					JsonConvert.SerializeObject(Reports.Select(r => new {ReportId = r.Id, Title = r.Title, Config = r.Config}).ToList())));
			}
		}

		/// <summary>
		/// One report row, regular or saved, rendered as a leaf node.
		/// </summary>
		private class ReportItem : IReportItem
		{
			public Guid Id { get; set; }
			public Guid? SetId { get; set; }
			public string Title { get; set; }
			public ChartStyle Style { get; set; }
			public Guid? FolderId { get; set; }
			public SavedReportInfo Saved { get; set; }
			public bool ShowGrid { get; set; }
			public bool ShowChart { get; set; }
			public bool CanFilter { get; set; }
			public bool CanMaskMatches { get; set; }
			public bool HasDrillDown { get; set; }
			public int Sort { get; set; }

			public void CreateNodes(TreeNodeCollection nodes)
			{
				var reportNode = new TreeNode(Title) { Leaf = true };
				nodes.Add(reportNode);

				if(Saved != null)
				{
					// Saved reports get a composite reportId#savedId node id, which ReportNodeData
					// parses back. They also get a CSS class that marks whether the current user
					// owns them.
					reportNode.NodeID = ReportNodeData.GetSavedReportId(Id, Saved.Id);
					if(Saved.IsOwner)
						reportNode.Cls = "savedReportOwner";
					else
						reportNode.Cls = "savedReport";
				}
				else reportNode.NodeID = Id.ToString();

				reportNode.CustomAttributes.Add(new ConfigItem("Config", JsonConvert.SerializeObject(Config)));

				reportNode.IconCls = IconCls;
			}

			/// <summary>
			/// Config is sent to the client as JSON. IsSaved is 1 for saved reports and 0
			/// otherwise.
			/// </summary>
			public object Config
			{
				get
				{
					return
						new
						{
							ShowGrid = ShowGrid,
							ShowChart = ShowChart,
							CanFilter = CanFilter,
							CanMaskMatches = CanMaskMatches,
							IsSaved = Saved != null ? 1 : 0
						};
				}
			}

			/// <summary>
			/// Maps the chart style to an icon CSS class. Any other style gets an empty class.
			/// </summary>
			public string IconCls
			{
				get
				{
					switch(Style)
					{
						case ChartStyle.Bar: return "iconReportBar";
						case ChartStyle.Pie: return "iconReportPie";
						case ChartStyle.Line: return "iconReportLine";
						default: return string.Empty;
					}
				}
			}
		}

		/// <summary>
		/// The saved report's int id, and whether the current user owns it (column 4 equal to 1).
		/// </summary>
		private class SavedReportInfo
		{
			public SavedReportInfo(int id, bool isOwner)
			{
				Id = id;
				IsOwner = isOwner;
			}

			public int Id { get; private set; }
			public bool IsOwner { get; private set; }
		}
		#endregion

		/// <summary>
		/// Common view of sets and reports that lets TreeNodeLoad sort them by Sort, group them by
		/// FolderId and render them with CreateNodes.
		/// </summary>
		private interface IReportItem
		{
			int Sort { get; }
			Guid? FolderId { get; set; }

			void CreateNodes(TreeNodeCollection nodes);
		}
	}
}
