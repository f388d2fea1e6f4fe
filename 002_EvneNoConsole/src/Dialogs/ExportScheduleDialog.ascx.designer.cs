namespace EvneNo.Console.Dialogs {
    
    
    public partial class ExportScheduleDialog {
        
        /// <summary>
        /// dialog control.
        /// </summary>
        protected global::Coolite.Ext.Web.Window dialog;
        
        /// <summary>
        /// schedule control.
        /// </summary>
        protected global::EvneNo.Console.Dialogs.ScheduleControl schedule;
        
        /// <summary>
        /// okButton control.
        /// </summary>
        protected global::Coolite.Ext.Web.Button okButton;
    }
}
