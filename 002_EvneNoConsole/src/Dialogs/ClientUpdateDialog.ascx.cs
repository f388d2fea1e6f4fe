/*
 * Handles the update dialog's AJAX request by reading two flags and asking
 * LatestSoftwareVersionHelper to refresh the local client version, the local dat version, or both.
 */
using System;
using Coolite.Ext.Web;
using EvneNo.Console.Web;
using EvneNo.Web;
using EvneNo.Server.Data;

namespace EvneNo.Console.Dialogs
{
    public partial class ClientUpdateDialog : System.Web.UI.UserControl
    {
        protected void Page_Load(object sender, EventArgs e)
        {
        }

        public void OnUpdate(object sender, AjaxEventArgs e)
        {
            bool updateClient;
            bool updateDat;

            // A missing or unparseable flag leaves the value false, so that update is skipped.
            bool.TryParse(e.ExtraParams["updateClient"], out updateClient);
            bool.TryParse(e.ExtraParams["updateDat"], out updateDat);

            try
            {
                var latestVersionHelper = new LatestSoftwareVersionHelper();

                if(updateClient)
                    latestVersionHelper.UpdateLocalSoftwareVersion();

                if (updateDat)
                    latestVersionHelper.UpdateLocalDatVersion();
            }
            catch (Exception ex)
            {
                // If the client update throws, the dat update is not attempted, and the error goes
                // back to the AJAX caller with this message.
                CooliteHelper.HandleException(ex, e, "Could not update local software version");
                return;
            }
        }
    }
}
