namespace EvneNo.Console.Dialogs
{
    public partial class LocationPropertiesDialog
    {
        protected global::Coolite.Ext.Web.Window dialog;
        protected global::Coolite.Ext.Web.TextField fileSizeTextBox;
        protected global::Coolite.Ext.Web.TextField createDateTextBox;
        protected global::Coolite.Ext.Web.TextField modifyDateTextBox;
        protected global::Coolite.Ext.Web.TextField accessDateTextBox;
        protected global::Coolite.Ext.Web.TextField fileAttributesTextBox;
        protected global::Coolite.Ext.Web.TextField fileOwnerTextBox;
        protected global::Coolite.Ext.Web.GenericPlugin ctl22;
        protected global::Coolite.Ext.Web.Button okButton;
    }
}
