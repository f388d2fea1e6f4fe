/*
 * Serves the log-data grid. A store refresh loads rows through EndpointsControlsHandler, adds the
 * export script when the handler reports exportable columns, and then binds. Deletions are removed
 * by the LogData Id column. The filter panel reads and writes its filter through FiltersCache.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Coolite.Ext.Web;
using EvneNo.Console.Processing.EndpointsData;
using EvneNo.Console.Web;
using EvneNo.Server.Data;

namespace EvneNo.Console.Controls {
    public class LogData : System.Web.UI.UserControl {
        protected FilterPanel filterPanel;
        protected Store store;
        protected GridPanel grid;

        /// <summary>
        /// Subscribes on every request, postbacks included, because handlers attached in code are
        /// not kept between requests.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e) {
            this.filterPanel.OnShow += new FilterPanelEventHandler(this.LogDataFilterPanelOnShow);
            this.filterPanel.OnChange += new FilterPanelEventHandler(this.FilterPanelOnChange);
        }

        protected void StoreOnRefreshData(Object sender, StoreRefreshDataEventArgs e) {
            try {
                Boolean exportableColumns;
                this.store.DataSource = EndpointsControlsHandler.GetLogData(e, out exportableColumns);
                // GetLogData sets the out flag. The export script is queued before DataBind.
                if (exportableColumns) {
                    this.store.ScriptManager.AddScript(EndpointsControlsHandler.GetCanExportScript("Endpoints.LogData"));
                }

                this.store.DataBind();
            }
            catch (Exception ex) {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        protected void StoreOnBeforeChanged(Object sender, BeforeStoreChangedEventArgs e) {
            EndpointsControlsHandler.RemoveRows(e, DbSchema.LogData, DbSchema.LogData.Id);
        }

        private void LogDataFilterPanelOnShow(object sender, FilterPanelEventArgs e) {
            // Builds the filter config from the log grid state and the cached primary-key list. It
            // then restores the filter that FiltersCache holds for this panel's Info.
            e.Config = new LogsGridState().GetFilterConfig(FiltersCache.GetPrimaryKeyInfoList());
            e.Filter = FiltersCache.GetFilter(e.Info);
        }

        private void FilterPanelOnChange(object sender, FilterPanelEventArgs e) {
            FiltersCache.SetFilter(e.Info, e.Filter);
        }
    }
}
