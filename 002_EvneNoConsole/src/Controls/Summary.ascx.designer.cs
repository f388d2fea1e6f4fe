namespace EvneNo.Console.Controls
{
    public partial class Summary
    {
        protected global::Coolite.Ext.Web.Store store1;

        protected global::Coolite.Ext.Web.Store store2;

        protected global::Coolite.Ext.Web.Portlet portletGrid1;

        protected global::Coolite.Ext.Web.GridPanel grid1;

        protected global::Coolite.Ext.Web.Portlet portletChart;

        protected global::Coolite.Ext.Web.Panel chartWrapper;

        protected global::Coolite.Ext.Web.Portlet portletGrid2;

        protected global::Coolite.Ext.Web.GridPanel grid2;
    }
}
