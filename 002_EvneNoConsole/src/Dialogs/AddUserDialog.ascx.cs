/*
 * Creates a console user from the dialog's name and password fields after checking the add-user
 * permission.
 */
using System;
using System.Web.Security;
using System.Web.UI;
using Coolite.Ext.Web;
using EvneNo.Console.Web;
using EvneNo.Server.Data.Security;
using EvneNo.Web;

namespace EvneNo.Console.Dialogs
{
	public class AddUserDialog : UserControl
	{
		protected Window dialog;
		protected TextField nameTextField, passwordTextField, confirmPasswordTextField;
		protected Button okButton;

		protected void Page_Load(object sender, EventArgs e)
		{}

		protected void OkButtonOnClick(object sender, AjaxEventArgs e)
		{
			try
			{
				PermissionsHelper.VerifyManageUsersPermission(Permission.AddUser);

				string name = nameTextField.Text.Trim();
				string password = passwordTextField.Text.Trim();

				// Both fields are trimmed before they are compared, so values that differ only in
				// leading or trailing spaces still match.
				if (password != confirmPasswordTextField.Text.Trim())
					throw new InformationException("The password and its confirmation do not match.");

				MembershipCreateStatus status;
				// No e-mail, question or answer is given, and the user is created as approved.
				Membership.CreateUser(name, password, null, null, null, true, out status);

				// Any status other than Success is reported by its name, for example
				// DuplicateUserName.
				if (status != MembershipCreateStatus.Success)
					throw new InformationException("Adding the user '{0}' was unsuccessful: {1}.", name, status);
			}
			catch (Exception ex)
			{
				CooliteHelper.HandleException(ex, e);
			}
		}
	}
}
