/*
 * Backs a data settings panel with two purge filters and two grids of import excludes, one set for
 * match data and one for log data. Page_Load sets purge button and grid visibility from
 * permissions on the first request, and attaches the filter panel handlers on every request.
 * Showing a purge filter gives it no filter and the field configuration of the matching grid
 * state; a change passes the chosen filter to EndpointsControlsHandler. The grids load rows
 * through ImportExcludesHandler. Each store change only removes the deleted ids from the exclude
 * table and then cancels the store's own handling.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Coolite.Ext.Web;
using EvneNo.Console.Processing.EndpointsData;
using EvneNo.Console.Processing.Filtering;
using EvneNo.Console.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Web;

namespace EvneNo.Console.Controls
{
    public partial class SettingsData : System.Web.UI.UserControl
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                Authorization authorization = WebHelper.Authorization;
                if (authorization.Check(Permission.PurgeEndpointData))
                {
                    // The accept script calls the client function acceptPurgeDataFilter with the
                    // panel's ClientID, and it is set only for users who may purge.
                    SetAcceptScript(purgeMatchData);
                    SetAcceptScript(purgeLogData);
                    purgeMatchDataToolbarButton.Visible = purgeLogDataToolbarButton.Visible = true;
                }
                else
                {
                    purgeMatchDataToolbarButton.Visible = purgeLogDataToolbarButton.Visible = false;
                }
                matchesExcludesGrid.Visible = logsExcludesGrid.Visible = authorization.Check(Permission.ModifyImportSettings);
            }
            // These handlers are attached outside the IsPostBack check because event subscriptions
            // are not kept between requests, so each postback must add them again to receive
            // OnShow and OnChange.
            purgeMatchData.OnShow += PurgeMatchDataOnShow;
            purgeMatchData.OnChange += purgeMatchDataOnChange;
            purgeLogData.OnShow += PurgeLogDataOnShow;
            purgeLogData.OnChange += PurgeLogDataOnChange;
        }

        private void SetAcceptScript(FilterPanel panel)
        {
            panel.AcceptFilterScript = ScriptHelper.GetScript(
                null, 
                string.Format("acceptPurgeDataFilter({0})", panel.ClientID), 
                GetScriptReturnType.AfterCreate).ToString();
        }

        private void purgeMatchDataOnChange(object sender, FilterPanelEventArgs e)
        {
            EndpointsControlsHandler.EnqueuePurgeMatchData(e.Filter);
        }

        private void PurgeLogDataOnChange(object sender, FilterPanelEventArgs e)
        {
            EndpointsControlsHandler.EnqueuePurgeLogData(e.Filter);
        }

        private void PurgeMatchDataOnShow(object sender, FilterPanelEventArgs e)
        {
            FilterOnShow(e, new MatchesGridState());
        }

        private void PurgeLogDataOnShow(object sender, FilterPanelEventArgs e)
        {
            FilterOnShow(e, new LogsGridState());
        }

        /// <summary>
        /// Starts the panel with no filter and builds its fields from the grid state's filter
        /// configuration over the cached primary key info, so a purge filters on the same fields as
        /// the matching grid.
        /// </summary>
        private void FilterOnShow(FilterPanelEventArgs e, DataGridState state)
        {
            e.Filter = null;
            e.Config = state.GetFilterConfig(FiltersCache.GetPrimaryKeyInfoList());
        }

        /// <summary>
        /// Row shape for the match excludes store; ObjectData&lt;MatchesExclude&gt; maps the
        /// store's deleted records back to this type to read their Id.
        /// </summary>
        private class MatchesExclude
        {
            public int Id { get; set; }
            public string Match { get; set; }
            public string MatchTypes { get; set; }
            public string Location { get; set; }
            public string LocationTypes { get; set; }
            public bool LocationProcessed { get; set; }
        }

        private class LogsExclude
        {
            public int Id { get; set; }
            public string Message { get; set; }
        }

        /// <summary>
        /// Rows are collected through the callback inside a DataHelper scope and then bound. On any
        /// failure, including the permission check, the error goes to ExceptionHelper and the store
        /// is not rebound.
        /// </summary>
        protected void MatchesStoreOnRefreshData(object sender, StoreRefreshDataEventArgs e)
        {
        	var data = new List<MatchesExclude>();
            try
            {
				WebHelper.Authorization.Verify(Permission.ModifyImportSettings);
				using (DataHelper helper = new DataHelper())
                {
					ImportExcludesHandler.EnumerateMatchDataExcludes(helper, 
						delegate(int id, string match, List<string> matchTypes, string location, List<string> locationTypes, bool locationProcessed) { 
                		data.Add(new MatchesExclude 
						{ 
							Id = id, 
							Match = match, 
							MatchTypes = matchTypes != null ? matchTypes.Join(", ") : string.Empty, 
							Location = location, 
							LocationTypes = locationTypes != null ? locationTypes.Join(", ") : string.Empty,
							LocationProcessed = locationProcessed,
						});
                		
                	});
                }
                matchesExcludesStore.DataSource = data;
                matchesExcludesStore.DataBind();
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        protected void LogsStoreOnRefreshData(object sender, StoreRefreshDataEventArgs e)
        {
        	var data = new List<LogsExclude>();
            try
            {
				WebHelper.Authorization.Verify(Permission.ModifyImportSettings);
				using (DataHelper helper = new DataHelper())
				{
					ImportExcludesHandler.EnumerateLogDataExcludes(helper, 
					                                     delegate(int id, string message) { data.Add(new LogsExclude { Id = id, Message = message }); });
				}
                logsExcludesStore.DataSource = data;
                logsExcludesStore.DataBind();
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        /// <summary>
        /// Only deletions are applied: the ids of deleted records are removed from the match
        /// exclude table by its Id column, and added or edited records are not stored.
        /// </summary>
        protected void MatchesStoreOnBeforeChanged(object sender, BeforeStoreChangedEventArgs e)
        {
            try
            {
                WebHelper.Authorization.Verify(Permission.ModifyImportSettings);

                GridDataHandler.RemoveDataRows(DbSchema.MatchDataImportExclude,
                                               DbSchema.MatchDataImportExclude.Id,
                                               e.DataHandler.ObjectData<MatchesExclude>().Deleted
                                                .Select(exclude => exclude.Id).ToList());
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex, true);
            }
            finally
            {
                // Cancelling in finally stops the store's own save processing whether or not the
                // delete succeeded.
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Works like MatchesStoreOnBeforeChanged, for the log exclude table.
        /// </summary>
        protected void LogsStoreOnBeforeChanged(object sender, BeforeStoreChangedEventArgs e)
        {
            try
            {
                WebHelper.Authorization.Verify(Permission.ModifyImportSettings);

                GridDataHandler.RemoveDataRows(DbSchema.LogDataImportExclude,
                                               DbSchema.LogDataImportExclude.Id,
                                               e.DataHandler.ObjectData<LogsExclude>().Deleted
                                                .Select(exclude => exclude.Id).ToList());
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex, true);
            }
            finally
            {
                e.Cancel = true;
            }
        }
    }
}
