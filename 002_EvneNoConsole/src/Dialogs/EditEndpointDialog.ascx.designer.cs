namespace EvneNo.Console.Dialogs
{
    public partial class EditEndpointDialog
    {
        protected global::Coolite.Ext.Web.Store ipsStore;

        protected global::Coolite.Ext.Web.Store macsStore;

        protected global::Coolite.Ext.Web.Window dialog;

        protected global::Coolite.Ext.Web.TextField nameTextField;

        protected global::Coolite.Ext.Web.TextField ipTextField;

        protected global::Coolite.Ext.Web.MultiSelect ipsMultiSelect;

        protected global::Coolite.Ext.Web.TextField macTextField;

        protected global::Coolite.Ext.Web.MultiSelect macsMultiSelect;

        protected global::Coolite.Ext.Web.Button okButton;
    }
}
