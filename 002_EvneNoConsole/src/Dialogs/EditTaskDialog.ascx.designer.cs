namespace EvneNo.Console.Dialogs
{
    public partial class EditTaskDialog
    {
        protected global::Coolite.Ext.Web.Window dialog;

        protected global::Coolite.Ext.Web.TextField nameTextField;

        protected ScheduleControl schedule;

        protected TaskSettings taskSettings;

        protected global::Coolite.Ext.Web.Button okButton;

        protected global::Coolite.Ext.Web.Hidden mode;
    }
}
