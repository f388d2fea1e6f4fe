/*
 * Fills a settings panel with version details and answers two Ajax requests about updates. When
 * the panel is activated, one DataHelper supplies the installed version and install date, and a
 * LatestSoftwareVersionHelper built on the same connection supplies the client and definitions
 * versions. OnUpdateDefinitions refreshes only the local definitions label. OnCheckForUpdates
 * writes its results into the response's extra parameters instead of labels, so client script must
 * display them. Each handler passes any exception to CooliteHelper.HandleException instead of
 * letting it escape.
 */
using System;
using EvneNo.Console.Processing.Management;
using EvneNo.Console.Web;
using EvneNo.Server.Data;
using EvneNo.Web;
using Ext = Coolite.Ext;

namespace EvneNo.Console.Controls
{
    public partial class SettingsResources : System.Web.UI.UserControl
    {
        protected void Page_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Activate the panel.
        /// </summary>
        protected void PanelOnActivate(object sender, Ext.Web.AjaxEventArgs e)
        {
            try
            {
                using( DataHelper db = new DataHelper() )
                {
                    versionLabel.Text = VersionInfoHelper.GetVersion( db );
                    yourDefinitionsVersionLabel.Text = VersionInfoHelper.GetCurrentDefinitionsVersion().ToString();
                    installDateLabel.Text = VersionInfoHelper.GetInstallDate( db );

                    LatestSoftwareVersionHelper vInfo = new LatestSoftwareVersionHelper( db );
                    // The stored version uses semicolons as separators, so a value such as "5;2;1"
                    // is displayed as "5.2.1".
                    clientVersionLabel.Text = vInfo.EntVersion.Replace( ";", "." );
                    datVersionLabel.Text = vInfo.EntVersionDat.ToString();
                }
            }
            catch( Exception ex )
            {
                CooliteHelper.HandleException( ex, e );
            }
        }

        /// <summary>
        /// Update definitions to the newest possible version.
        /// </summary>
        public void OnUpdateDefinitions(object sender, Ext.Web.AjaxEventArgs e)
        {
            try
            {
                // The label shows the version number that UpdateDefinitions returns, so the panel
                // reflects the result without being reactivated.
                yourDefinitionsVersionLabel.Text = PoliciesDataHandler.UpdateDefinitions().ToString();
            }
            catch( Exception ex )
            {
                CooliteHelper.HandleException( ex, e );
            }
        }

        /// <summary>
        /// Check for newer versions of Enterprise console and definitions.
        /// </summary>
        public void OnCheckForUpdates(object sender, Ext.Web.AjaxEventArgs e)
        {
            try
            {
                LatestSoftwareVersionHelper vInfo = new LatestSoftwareVersionHelper();

                // When this method returns, there's a new SW version or not, but if there's no new version available, no exception is thrown
                vInfo.CheckForUpdates();
                // The remote version is formatted the same way as clientVersionLabel, with
                // semicolons replaced by dots.
                e.ExtraParamsResponse["cliVersion"] = vInfo.RemoteEntVersion.Replace( ";", "." );
                e.ExtraParamsResponse["datVersion"] = vInfo.RemoteEntVersionDat.ToString();
                // bool.ToString gives "True" or "False"; lowering it yields "true" or "false", the
                // literal form that client script can compare directly.
                e.ExtraParamsResponse["isNewClient"] = vInfo.NewVersionAvailable.ToString().ToLower();
                e.ExtraParamsResponse["isNewDat"] = vInfo.NewDatAvailable.ToString().ToLower();
            }
            catch( Exception ex )
            {
                CooliteHelper.HandleException( ex, e );
            }
        }
    }
}
