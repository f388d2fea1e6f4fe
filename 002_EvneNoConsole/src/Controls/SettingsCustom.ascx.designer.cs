namespace EvneNo.Console.Controls
{
    public partial class SettingsCustom
    {
        protected Coolite.Ext.Web.Panel panel;
        protected Coolite.Ext.Web.TriggerField shredColorTriggerField;
        protected Coolite.Ext.Web.TriggerField scrubColorTriggerField;
        protected Coolite.Ext.Web.TriggerField secureColorTriggerField;
        protected Coolite.Ext.Web.TriggerField quarantineColorTriggerField;
        protected Coolite.Ext.Web.TriggerField recycleColorTriggerField;
        protected Coolite.Ext.Web.TriggerField ignoreColorTriggerField;
        protected Coolite.Ext.Web.TriggerField noneColorTriggerField;
        protected Coolite.Ext.Web.TriggerField defaultColorTriggerField;
        protected Coolite.Ext.Web.Button resetColorsButton;
        protected Coolite.Ext.Web.Checkbox matchesTimestampCheckbox;
        protected Coolite.Ext.Web.Panel globalSettingsPanel;
        protected Coolite.Ext.Web.Checkbox dataLocalTimeCheckbox;
        protected Coolite.Ext.Web.TextField companyNameTextField;
        protected Coolite.Ext.Web.Button saveGlobalSettingsButton;
        protected Coolite.Ext.Web.Window colorWindow;
    }
}
