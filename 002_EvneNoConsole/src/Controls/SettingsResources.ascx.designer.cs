namespace EvneNo.Console.Controls
{
    public partial class SettingsResources
    {
        protected global::Coolite.Ext.Web.Panel panel;

        protected global::Coolite.Ext.Web.Label versionLabel;

        protected global::Coolite.Ext.Web.Label installDateLabel;

        protected global::Coolite.Ext.Web.Label yourDefinitionsVersionLabel;

        protected global::Coolite.Ext.Web.Button updateDefinitions;

        protected global::Coolite.Ext.Web.Label clientVersionLabel;

        protected global::Coolite.Ext.Web.Label datVersionLabel;

        protected global::Coolite.Ext.Web.Button updateSoftwareVersionButton;
    }
}
