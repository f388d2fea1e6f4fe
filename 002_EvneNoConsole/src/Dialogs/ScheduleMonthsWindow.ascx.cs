/*
 * Fills the months checkbox group in a dialog window with one checkbox per Month value. This
 * happens only on the first load of the control, not on postbacks.
 */
namespace EvneNo.Console.Dialogs
{
	using System;
	using System.Web;
	using System.Web.UI;
	using System.Web.UI.WebControls;

	using Coolite.Ext.Web;

	using EvneNo.Scheduling;
	using EvneNo.Web;


	public class ScheduleMonthsWindow : UserControl
	{
		protected Coolite.Ext.Web.Window dialog;
		protected Coolite.Ext.Web.FieldSet monthsFieldSet;
		protected Coolite.Ext.Web.CheckboxGroup monthsCheckboxGroup;
		protected Coolite.Ext.Web.Button okButton;

		protected void Page_Load(object sender, EventArgs e)
		{
			if (!IsPostBack)
			{
				// Months
				foreach (IntStringPair month in EnumUtility.GetValuesAsList<Month>())
				{
					// Passes the full month name and its first three characters, so "September"
					// gives "Sep".
					monthsCheckboxGroup.Items.Add(CooliteHelper.CreateCheckBox(month.Second, month.Second.Substring(0, 3)));
				}
			}
		}
	}
}
