/*
 * Backs the match-data grid the same way as the log grid, with two additions. The first,
 * non-postback load calls WebHelper.GetAuthorization. Each refresh also passes in a SummaryState
 * that GetMatchData fills, and the summary script is emitted only when that state reports
 * summaries.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Coolite.Ext.Web;
using EvneNo.Console.Processing;
using EvneNo.Console.Processing.EndpointsData;
using EvneNo.Console.Web;
using EvneNo.Server.Data;

namespace EvneNo.Console.Controls {
    public class MatchData : System.Web.UI.UserControl {
        /// <summary>
        /// The same page name goes into both generated scripts, so the summary and export scripts
        /// address the same client page.
        /// </summary>
        private const String JsPageName = "Endpoints.MatchData";

        protected FilterPanel filterPanel;
        protected Store store;
        protected GridPanel grid;

        protected void Page_Load(object sender, EventArgs e) {
            if (!this.IsPostBack) {
                WebHelper.GetAuthorization(false);
            }

            this.filterPanel.OnShow += new FilterPanelEventHandler(this.GridMatchDataFilterPanelOnShow);
            this.filterPanel.OnChange += new FilterPanelEventHandler(this.FilterPanelOnChange);
        }

        private void GridMatchDataFilterPanelOnShow(object sender, FilterPanelEventArgs e) {
            e.Config = new MatchesGridState().GetFilterConfig(FiltersCache.GetPrimaryKeyInfoList());
            e.Filter = FiltersCache.GetFilter(e.Info);
        }

        private void FilterPanelOnChange(object sender, FilterPanelEventArgs e) {
            FiltersCache.SetFilter(e.Info, e.Filter);
        }

        protected void StoreOnRefreshData(Object sender, StoreRefreshDataEventArgs e) {
            try {
                // A new state is created for each refresh, so summaries from an earlier request
                // cannot carry into this one.
                SummaryState state = new SummaryState();

                Boolean exportableColumns;
                this.store.DataSource = EndpointsControlsHandler.GetMatchData(e, state, out exportableColumns);

                // Both scripts are queued before DataBind: summaries first, then the export flag.
                if (state.HasSummaries) {
                    this.store.ScriptManager.AddScript(state.GetScript(JsPageName));
                }
                if (exportableColumns) {
                    this.store.ScriptManager.AddScript(EndpointsControlsHandler.GetCanExportScript(JsPageName));
                }

                this.store.DataBind();
            }
            catch (Exception ex) {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        protected void StoreOnBeforeChanged(Object sender, BeforeStoreChangedEventArgs e) {
            // Deleted rows are removed from the Matches table, keyed by its Id column.
            EndpointsControlsHandler.RemoveRows(e, DbSchema.Matches, DbSchema.Matches.Id);
        }
    }
}
