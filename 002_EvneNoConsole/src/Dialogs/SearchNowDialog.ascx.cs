/*
 * Schedules an immediate search for one endpoint when the dialog's OK button is clicked. After the
 * PerformImmediateSearch permission check, one database transaction removes the policies of the
 * endpoint's existing search-now tasks and then stores a new SearchNow task built from the
 * taskSettings control. The dialog hides only after the commit succeeds. Every exception,
 * including the InformationException raised for a blocking search or a failed creation, is passed
 * to CooliteHelper.HandleException together with the ajax event.
 */
using System;
using System.Linq;
using EvneNo.ClientSettings.Core;
using EvneNo.Console.Processing.Management;
using EvneNo.Console.Web;
using EvneNo.Scheduling;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.Security;
using EvneNo.Web;
using Coolite.Ext.Web;

// ReSharper disable RedundantDelegateCreation

namespace EvneNo.Console.Dialogs
{
    public class SearchNowDialog : System.Web.UI.UserControl
    {
        #region Nested Classes

        /// <summary>
        /// Name/value pair whose properties are set once in the constructor and are read-only from
        /// outside.
        /// </summary>
        private sealed class Item
        {
            public Item(string name, string value)
            {
                Name = name;
                Value = value;
            }

            public string Name { get; private set; }

            public string Value { get; private set; }
        }

        #endregion
        #region Constants

        private const string EmptyPolicyId = "";
        #endregion

        #region Controls

        protected Window dialog;
        protected TaskSettings taskSettings;
        protected Button okButton;

        #endregion

        #region Event Handlers

        protected void Page_Load(object sender, EventArgs e)
        {
        }

        protected void OkButtonOnClick(object sender, AjaxEventArgs e)
        {
            try
            {
                WebHelper.Authorization.Verify(Permission.PerformImmediateSearch);
                // The endpoint id comes from the ajax event, not from a field of this control.
                var endPointId = UIHelper.GetEndpointId(e);
                var stopTask = taskSettings.StopTask;
                using (var db = new DataHelper())
                {
                    db.BeginTransaction();

                    // delete tasks and policies  
                    var tasks = TasksDataHandler.GetSearchNowTasks(db, endPointId, stopTask == StopTask.RunAnyway);
                    // GetSearchNowTasks is asked to include running tasks only when the user chose
                    // StopTask.RunAnyway; a null result means something blocks the new search, and
                    // the throw happens before any policy is removed.
                    if (tasks == null)
                        throw new InformationException("Another immediate search is scheduled or in progress. Choose one of the stop task options to schedule a new search.");

                    // Removes the policy of every returned task inside the same transaction, so
                    // the removal and the new task are committed together.
                    foreach (var policyId in tasks.Select(ti => ti.PolicyId))
                    {
                        PoliciesDataHandler.RemovePolicy(db, policyId);
                    }

                    // A day schedule with DaysInterval 0 is set before UpdateTask applies the
                    // dialog's stop options and other settings to the task.
                    var task = new Task { Name = "Search Now", TaskType = TaskType.SearchNow, ScheduleByDay = new ScheduleByDay { DaysInterval = 0 } };
                    taskSettings.UpdateTask(task);
                    // The task is tied to the endpoint id through
                    // DataAssociationType.EndpointsCollection; a false result throws before
                    // CommitTransaction is reached.
                    if (!TasksDataHandler.CreateTask(db, task, endPointId, null, DataAssociationType.EndpointsCollection))
                        throw new InformationException("The task scheduling was unsuccessful.");
                    db.CommitTransaction();

                    // close window
                    dialog.Hide();
                }
            }
            catch (Exception ex)
            {
                CooliteHelper.HandleException(ex, e);
            }
        }
        #endregion
    }
}
