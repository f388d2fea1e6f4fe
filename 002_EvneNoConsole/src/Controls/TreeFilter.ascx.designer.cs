namespace EvneNo.Console.Controls
{
	public partial class TreeFilter
	{
		protected global::Coolite.Ext.Web.Toolbar toolbar;

		protected global::Coolite.Ext.Web.TextField textField;

		protected global::Coolite.Ext.Web.ToolbarButton clearButton;
	}
}
