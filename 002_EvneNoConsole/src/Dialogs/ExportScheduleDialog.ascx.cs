/*
 * Edits an export schedule kept in session state under "ExportSchedule". The show handler seeds
 * the ScheduleControl from that entry or clears it first, and the OK handler stores the edited
 * schedule back and returns its text.
 */
using System;
using System.Collections.Generic;
using Coolite.Ext.Web;
using EvneNo.Console.Web;
using EvneNo.Web;
using EvneNo.Server.Data;
using EvneNo.Scheduling;
using EvneNo.Server.Data.ServiceJobs;

namespace EvneNo.Console.Dialogs
{
    public partial class ExportScheduleDialog : System.Web.UI.UserControl
    {
        protected void Page_Load(object sender, EventArgs e)
        {
        }

        protected void DialogOnBeforeShow(object sender, AjaxEventArgs e)
        {
            try
            {
                bool clear;
                bool.TryParse(e.ExtraParams["clear"], out clear);

                // With clear set, the stored entry is removed and the control gets null. Otherwise
                // a missing entry, or one that is not a Schedule, also gives null.
                var schedule = clear ? null : Session["ExportSchedule"] as Schedule;

                if (clear)
                    Session.Remove("ExportSchedule");

                this.schedule.OnBeforeShow(schedule);
            }
            catch (Exception ex)
            {
                CooliteHelper.HandleException(ex, e);
            }
        }

        protected void OkButtonOnClick(object sender, AjaxEventArgs e)
        {
            try
            {
                var serviceSchedule = new ServiceSchedule();
                this.schedule.OnOK(serviceSchedule);

                Session["ExportSchedule"] = serviceSchedule;

                // The schedule's ToString text is returned in the "Info" response parameter.
                e.ExtraParamsResponse["Info"] = serviceSchedule.ToString();
            }
            catch (Exception ex)
            {
                CooliteHelper.HandleException(ex, e);
            }
        }
    }
}
