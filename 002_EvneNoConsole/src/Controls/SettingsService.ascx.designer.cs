namespace EvneNo.Console.Controls
{
    public partial class SettingsService
    {
        protected Coolite.Ext.Web.Store storeJobs;
        protected Coolite.Ext.Web.Store storeSchedules;
        protected Coolite.Ext.Web.GridPanel gridJobs;
        protected Coolite.Ext.Web.GridPanel gridSchedules;
    }
}
