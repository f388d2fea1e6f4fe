/*
 * Backs the Active Directory settings panel by copying the stored AD configuration into its form
 * fields when the panel activates, and writing the fields back through
 * ADConfiguration.Handler.Save when the save button is clicked. Both handlers pass any exception
 * to CooliteHelper.HandleException along with the Ajax event arguments, so the failure goes back
 * in the Ajax response rather than escaping the handler.
 */
using System.Web.UI;
using EvneNo.Console;
using Coolite.Ext.Web;
using DirectoryServices = System.DirectoryServices;
using EvneNo.Config;
using EvneNo.Web;

namespace EvneNo.Console.Controls
{
  public partial class SettingsAD : UserControl
  {
    protected Panel panel;
    protected TextField pathTextField;
    protected TextField userTextField;
    protected TextField passTextField;
    protected Coolite.Ext.Web.Checkbox allowLdapTagsCheckBox; 
    protected TextField authTextField;
    protected TextField compRDNTextField;
    protected TextField computerNameAttrTextField;
    protected TextField ouNameAttrTextField;
    protected Coolite.Ext.Web.Checkbox deferOnEditCheckBox; 
    protected Button saveButton;

    #region Event Handlers

    protected void Page_Load(object sender, System.EventArgs e)
    {
      
    }

    /// <summary>
    /// The form is filled each time the panel is activated, so it shows the values stored at that
    /// moment rather than what it held when the page was built.
    /// </summary>
    protected void PanelOnActivate(object sender, AjaxEventArgs e)
    {
      try
      {
        var config = ADConfiguration.Handler.Read();

        this.pathTextField.Text = config.Path;
        this.userTextField.Text = config.User;
        this.passTextField.Text = config.Password;
        this.allowLdapTagsCheckBox.Checked = config.AllowLdapTags;

        var syncConfig = config.SyncConfig;

        // The flags value is shown as its enum string, for example "Secure, Sealing", which is the
        // form the save handler parses back.
        this.authTextField.Text = syncConfig.Authentication.ToString();
        this.compRDNTextField.Text = syncConfig.ComputersRDN;
        this.computerNameAttrTextField.Text = syncConfig.ComputerNameAttr;
        this.ouNameAttrTextField.Text = syncConfig.OUNameAttr;
        this.deferOnEditCheckBox.Checked = syncConfig.DeferOnEdit;
      }
      catch (System.Exception ex)
      {
        CooliteHelper.HandleException(ex, e);
      }
    }

    protected void SaveButtonOnClick(object sender, AjaxEventArgs e)
    {
      try
      {
        // Every field is written inside the callback, which receives the configuration section to
        // change.
        ADConfiguration.Handler.Save(section =>
          {
            section.Path = this.pathTextField.Text;
            section.User = this.userTextField.Text;
            section.Password = this.passTextField.Text;
            section.AllowLdapTags = this.allowLdapTagsCheckBox.Checked;

            var syncConfig = section.SyncConfig;

            string authStr = this.authTextField.Text.Trim();
            // A blank or whitespace-only entry means no authentication flags and is stored as
            // AuthenticationTypes.None.
            if (authStr == string.Empty)
            {
              syncConfig.Authentication = DirectoryServices.AuthenticationTypes.None;
            }
            else
            {
              try
              {
                syncConfig.Authentication = EnumUtility.Parse<DirectoryServices.AuthenticationTypes>(authStr);
              }
              catch (System.Exception)
              {
                // This return leaves only the callback, so ComputersRDN, the name attributes and
                // DeferOnEdit are not assigned in that call.
                e.Success = false;
                e.ErrorMessage = "The authentication types could not be parsed.";
                return;
              }
            }
            syncConfig.ComputersRDN = this.compRDNTextField.Text;
            string compNameAttr = this.computerNameAttrTextField.Text.Trim();
            // A blank entry falls back to "name"; for example "  " trims to empty and is stored as
            // "name". The OU attribute below follows the same rule.
            syncConfig.ComputerNameAttr = compNameAttr == string.Empty ? "name" : compNameAttr;
            string ouNameAttr = this.ouNameAttrTextField.Text.Trim();
            syncConfig.OUNameAttr = ouNameAttr == string.Empty ? "name" : ouNameAttr;
            syncConfig.DeferOnEdit = this.deferOnEditCheckBox.Checked;
          },
          true);
      }
      catch (System.Exception ex)
      {
        CooliteHelper.HandleException(ex, e);
      }
    }

    #endregion
  }
}
