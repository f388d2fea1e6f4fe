/*
 * Shows the login window to unauthenticated visitors and handles its OK click. The click
 * classifies the user name through the membership store. A locally requested admin account is let
 * past a lockout by unlocking it and resetting its password. A valid login issues the
 * forms-authentication cookie, while failures set the Ajax event's error message and hide the
 * window.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Coolite.Ext.Web;
using EvneNo.Console.Web;
using EvneNo.Server.Data;
using SD = EvneNo.Server.Data.Security;

namespace EvneNo.Console.Dialogs {
    public class LoginDialog : System.Web.UI.UserControl {
        protected Coolite.Ext.Web.Window dialog;
        protected Coolite.Ext.Web.TextField userNameTextField;
        protected Coolite.Ext.Web.TextField passwordTextField;
        protected Coolite.Ext.Web.Checkbox rememberCheckbox;
        protected Coolite.Ext.Web.Button okButton;

        protected void Page_Load(object sender, EventArgs e) {
            if (!this.IsPostBack) {
                // With debugging enabled, the remember checkbox is shown and pre-checked, so the
                // auth cookie becomes persistent by default.
                if (this.Context.IsDebuggingEnabled) {
                    this.rememberCheckbox.Visible = true;
                    this.rememberCheckbox.Checked = true;
                }

                if (!Request.IsAuthenticated) {
                    this.dialog.Show();
                }
            }
        }

        private enum UserState {
            Existing,
            NonExisting,
            Locked
        }

        private UserState GetUserState(String userName) {
            // Passing false to GetUser reads the user without updating its last-activity time.
            System.Web.Security.MembershipUser mu = System.Web.Security.Membership.GetUser(userName, false);
            if (mu == null) {
                return UserState.NonExisting;
            }
            else if (mu.IsLockedOut) {
                // A locked account is released only when four things hold: the request comes from
                // the local machine, the user is in the admin role, UnlockUser succeeds, and the
                // admin password is then reset. Only then does the user count as existing.
                if (Request.IsLocal) {
                    Boolean isAdmin;
                    using (DataHelper dh = new DataHelper()) {
                        isAdmin = SD.MembershipHelper.IsUserInAdminRole(dh, mu);
                    }
                    if (isAdmin && mu.UnlockUser()) {
                        SD.MembershipHelper.ResetAdminUserPassword(mu);
                        return UserState.Existing;
                    }
                }
                return UserState.Locked;
            }
            else {
                return UserState.Existing;
            }
        }

        protected void OkButtonClick(object sender, AjaxEventArgs e) {
            String userName = this.userNameTextField.Text.Trim();
            String password = this.passwordTextField.Text.Trim();

            // The password box is cleared before validation, whatever the outcome.
            this.passwordTextField.Text = String.Empty;

            UserState state = this.GetUserState(userName);

            switch (state) {
                case UserState.Existing: {
                        // Both the provider's AllowLogin and the membership password check must
                        // pass.
                        if (SD.MembershipHelper.MembershipProvider.AllowLogin(userName) && System.Web.Security.Membership.ValidateUser(userName, password)) {
                            System.Web.Security.FormsAuthentication.SetAuthCookie(userName, this.rememberCheckbox.Checked);
                            this.okButton.Disabled = true;
                            // Success returns before dialog.Hide; every failure path reaches it.
                            return;
                        }
                        else {
                            e.Success = false;
                            e.ErrorMessage = "Login failed.";
                        }
                        break;
                    }
                case UserState.Locked: {
                        e.Success = false;
                        e.ErrorMessage = "The account is locked out.";
                        break;
                    }
                case UserState.NonExisting: {
                        e.Success = false;
                        e.ErrorMessage = "Login failed.";
                        break;
                    }
            }

            this.dialog.Hide();
        }
    }
}
