/*
 * Creates a role from the trimmed name field when OK is clicked; a blank name does nothing. The
 * caller must hold the CreateRoles permission. Any error, including a failed permission check,
 * goes back to the client through the event's Success and ErrorMessage.
 */
using System;
using System.Web;
using System.Web.UI;
using EvneNo.Server.Data.Security;
using Coolite.Ext.Web;
using EvneNo.Web;
using EvneNo.Console.Web;

namespace EvneNo.Console.Dialogs
{
	public class AddRoleDialog : UserControl
	{
		protected Window dialog;
		protected TextField nameTextField;
		protected Button okButton;

		protected void Page_Load(object sender, EventArgs e)
		{}

		protected void OkButtonOnClick(object sender, AjaxEventArgs e)
		{
			try
			{
				string name = nameTextField.Text.Trim();

				if(!string.IsNullOrEmpty(name))
				{
					PermissionsHelper.VerifyPermission(Permission.CreateRoles);
					MembershipHelper.CreateRole(name);

					// Drops the cached role list so the new role shows up the next time roles are
					// read.
					Context.Cache.Remove(CacheKeys.Roles);
				}
			}
			catch(Exception ex)
			{
				e.Success = false;
				e.ErrorMessage = ex.Message;
			}
		}
	}
}
