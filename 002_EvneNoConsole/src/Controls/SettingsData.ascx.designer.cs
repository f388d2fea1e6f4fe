namespace EvneNo.Console.Controls
{
    public partial class SettingsData
    {
        protected FilterPanel purgeMatchData;
        protected FilterPanel purgeLogData;
        protected Coolite.Ext.Web.Store matchesExcludesStore;
        protected Coolite.Ext.Web.Store logsExcludesStore;
        protected Coolite.Ext.Web.Panel panel;
        protected Coolite.Ext.Web.GridPanel matchesExcludesGrid;
        protected Coolite.Ext.Web.GridPanel logsExcludesGrid;
        protected Coolite.Ext.Web.ToolbarButton purgeMatchDataToolbarButton;
        protected Coolite.Ext.Web.ToolbarButton purgeLogDataToolbarButton;
    }
}
