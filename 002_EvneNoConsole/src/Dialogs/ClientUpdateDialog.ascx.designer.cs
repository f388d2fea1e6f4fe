namespace EvneNo.Console.Dialogs {
    
    
    public partial class ClientUpdateDialog {
        
        /// <summary>
        /// dialog control.
        /// </summary>
        protected global::Coolite.Ext.Web.Window dialog;

        /// <summary>
        /// newVersionCheckBox control.
        /// </summary>
        protected global::Coolite.Ext.Web.Checkbox newVersionCheckBox;

        /// <summary>
        /// newDatCheckBox control.
        /// </summary>
        protected global::Coolite.Ext.Web.Checkbox newDatCheckBox;

        /// <summary>
        /// whatsNewLink control.
        /// </summary>
        protected global::Coolite.Ext.Web.HyperLink whatsNewLink;

        /// <summary>
        /// updateClientButton control.
        /// </summary>
        protected global::Coolite.Ext.Web.Button updateClientButton;

        /// <summary>
        /// cancelButton control.
        /// </summary>
        protected global::Coolite.Ext.Web.Button cancelButton;
    }
}
