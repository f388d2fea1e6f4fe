/*
 * Changes a user's password from a dialog. On first load, the old password field is hidden when
 * the current user may change passwords without it. On OK, an empty old password requires that
 * permission and a new password that meets the provider's rules. The password is then reset, and
 * the generated value is used as the old one for ChangePassword. Otherwise the ChangePassword
 * permission is checked and the typed old password is used.
 */
using System;
using Coolite.Ext.Web;
using EvneNo.Console.Controls;
using EvneNo.Console.Web;
using EvneNo.Server.Data.Security;
using EvneNo.Web;

namespace EvneNo.Console.Dialogs
{
    public class ChangePwdDialog : System.Web.UI.UserControl
    {
        protected Window dialog;
        protected TextField oldPasswordTextField, passwordTextField, confirmPasswordTextField;
        protected Button okButton;

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                this.oldPasswordTextField.Visible = !WebHelper.Authorization.Check(Permission.ChangeUserPasswordWithoutOldPwd);
            }
        }

        private System.Web.Security.MembershipUser GetUser(string name)
        {
            if (string.IsNullOrEmpty(name))
                return null;
            
            return System.Web.Security.Membership.GetUser(name, false);
        }

        protected void OkButtonOnClick(object sender, AjaxEventArgs e)
        {
            try
            {
                string name;
                var user = SettingsUsers.GetUser(e, out name);
                // Inputs are trimmed, so an old password of only whitespace counts as empty and
                // takes the reset path.
                string oldPwd = this.oldPasswordTextField.Text.Trim();
                if (String.IsNullOrEmpty(oldPwd))
                {
                    PermissionsHelper.VerifyManageUsersPermission(Permission.ChangeUserPasswordWithoutOldPwd);
                    // Rules are checked before the reset, so a rejected new password does not
                    // reset the account.
                    if (!MembershipHelper.MeetsPasswordRules(System.Web.Security.Membership.Provider, this.passwordTextField.Text.Trim()))
                    {
                        throw new InformationException("Changing the password of the user '{0}' was unsuccessful.", name);
                    }
                    oldPwd = System.Web.Security.Membership.Provider.ResetPassword(name,null);
                }
                else
                {
                    PermissionsHelper.VerifyManageUsersPermission(Permission.ChangeUserPassword);
                }

                if (!user.ChangePassword(oldPwd, this.passwordTextField.Text.Trim()))
                {
                    throw new InformationException("Changing the password of the user '{0}' was unsuccessful.", name);
                }
            }
            catch (Exception ex)
            {
                // Failures, including the unsuccessful-change exceptions, are passed to the Ajax
                // error handler with the event args.
                CooliteHelper.HandleException(ex, e);
            }
        }
    }
}
