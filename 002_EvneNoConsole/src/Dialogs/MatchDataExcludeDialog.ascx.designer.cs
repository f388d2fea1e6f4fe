namespace EvneNo.Console.Dialogs
{
	public partial class MatchDataExcludeDialog
	{
		protected global::Coolite.Ext.Web.Store matchTypesStore;

		protected global::Coolite.Ext.Web.Store locationFileTypesStore;

		protected global::Coolite.Ext.Web.Window dialog;

		protected global::Coolite.Ext.Web.Radio matchRadio;

		protected global::Coolite.Ext.Web.TextField matchTextField;

		protected global::Coolite.Ext.Web.Panel locationFileTypesPanel;

		protected global::Coolite.Ext.Web.MultiSelect locationFileTypesMultiSelect;

		protected global::Coolite.Ext.Web.Radio locationRadio;

		protected global::Coolite.Ext.Web.TextField locationTextField;

		protected global::Coolite.Ext.Web.Checkbox locProcessedCheckbox;

		protected global::Coolite.Ext.Web.Panel matchTypesPanel;

		protected global::Coolite.Ext.Web.MultiSelect matchTypesMultiSelect;

		protected global::Coolite.Ext.Web.Checkbox removeCheckbox;

		protected global::Coolite.Ext.Web.Button okButton;
	}
}
