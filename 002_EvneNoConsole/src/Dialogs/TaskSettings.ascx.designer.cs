namespace EvneNo.Console.Dialogs
{
	public partial class TaskSettings
	{
		protected global::Coolite.Ext.Web.Store stopTaskStore;

		protected global::Coolite.Ext.Web.ComboBox stopTaskComboBox;

		protected global::Coolite.Ext.Web.Checkbox userContextCheckBox;
	}
}
