using System;
using Coolite.Ext.Web;

namespace EvneNo.Console.Dialogs
{
	/// <summary>
	/// Edits one setting of a policy; the page's script fills it and posts the result through the policy's settings store.
	/// </summary>
	public class EditPolicySettingDialog : System.Web.UI.UserControl
	{
		protected Window dialog;
		protected TabPanel tabPanel;
		protected Label nameLabel;
		protected HtmlEditor explanationHtmlEditor;
		protected Button okButton;
		protected Button resetSettingButton;

		protected void Page_Load(object sender, EventArgs e)
		{
		}
	}
}
