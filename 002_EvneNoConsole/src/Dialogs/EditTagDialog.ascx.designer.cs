namespace EvneNo.Console.Dialogs {
    
    
    public partial class EditTagDialog {
        
        /// <summary>
        /// typesStore control.
        /// </summary>
        protected global::Coolite.Ext.Web.Store typesStore;
        
        /// <summary>
        /// dialog control.
        /// </summary>
        protected global::Coolite.Ext.Web.Window dialog;
        
        /// <summary>
        /// nameTextField control.
        /// </summary>
        protected global::Coolite.Ext.Web.TextField nameTextField;
        
        /// <summary>
        /// typeComboBox control.
        /// </summary>
        protected global::Coolite.Ext.Web.ComboBox typeComboBox;

        /// <summary>
        /// queryTextField control.
        /// </summary>
        protected global::Coolite.Ext.Web.TextField queryTextField;
        
        /// <summary>
        /// okButton control.
        /// </summary>
        protected global::Coolite.Ext.Web.Button okButton;
        
        /// <summary>
        /// mode control.
        /// </summary>
        protected global::Coolite.Ext.Web.Hidden mode;
    }
}
