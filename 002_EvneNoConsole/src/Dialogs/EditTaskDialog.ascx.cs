/*
 * Adds or edits a scheduled task from one dialog. Both handlers first call GetEditData, which
 * takes the task ID from the request and the add or edit choice from the hidden mode field. In
 * edit mode, the task is loaded before the dialog is shown and the name, schedule and settings
 * controls are filled from it; in add mode they are reset with null. On OK, a new Task is built
 * from the controls as a log export with organizational scope and is updated or created in a
 * transaction. The task's name, schedule and boundaries are then returned to the client.
 */
#region Using Directives

using System;
using System.Web.UI;
using EvneNo.ClientSettings.Core;
using EvneNo.Server.Data;
using EvneNo.Console.Processing.Management;
using EvneNo.Scheduling;
using EvneNo.Server.Data.Security;
using EvneNo.Console.Web;
using EvneNo.Web;
using Ext = Coolite.Ext;

#endregion

namespace EvneNo.Console.Dialogs
{
    public partial class EditTaskDialog : System.Web.UI.UserControl
    {
        /// <summary>
        /// Page life-cycle handler.
        /// </summary>
        protected void Page_Load( object sender, EventArgs e )
        {

        }

        /// <summary>
        /// Returns the dialog mode (add or edit) and also the ID of the task being edited.
        /// </summary>
        private Guid GetEditData( Ext.Web.AjaxEventArgs e, out bool editMode )
        {
            // An ID is required in both modes. In add mode it is the ID the new task is created
            // with.
            string idString = e.ExtraParams["editId"];

            if( string.IsNullOrEmpty( idString ) )
                throw new ApplicationException( "ID was not provided." );

            int modeVal;

            // Any integer other than 1, such as 0, means add mode. Text that is not a number is
            // rejected.
            if( !int.TryParse( mode.Text, out modeVal ) )
                throw new ApplicationException( "The mode was not recognized." );

            editMode = modeVal == 1;

            // The Guid constructor throws if the text is not a valid GUID, and the calling
            // handler's catch block reports that error.
            return new Guid( idString );
        }

        /// <summary>
        /// Init dialog before it's shown.
        /// </summary>
        protected void DialogOnBeforeShow(object sender, Ext.Web.AjaxEventArgs e)
        {
            try
            {
                bool editMode;
                Guid taskId = GetEditData( e, out editMode );

                if( editMode )
                {
                    dialog.Title = "Edit Task";
                    dialog.IconCls = "iconScheduleEdit";
                    okButton.Text = "Apply";

                    Task task;

                    using( DataHelper db = new DataHelper() )
                        task = TasksDataHandler.LoadTask( db, taskId );

                    nameTextField.Text = task.Name;
                    schedule.OnBeforeShow( task );
                    taskSettings.UpdateFromTask( task );
                }
                else
                {
                    dialog.Title = "Add New Task";
                    dialog.IconCls = "iconScheduleAdd";
                    okButton.Text = "Add";

                    nameTextField.Text = string.Empty;
                    schedule.OnBeforeShow( null );
                    taskSettings.UpdateFromTask( null );
                }
            }
            catch( Exception ex )
            {
                CooliteHelper.HandleException( ex, e );
            }
        }

        /// <summary>
        /// Save dialog data.
        /// </summary>
        protected void OkButtonOnClick(object sender, Ext.Web.AjaxEventArgs e)
        {
            try
            {
                WebHelper.Authorization.Verify( Permission.TaskManager );

                bool editMode;
                Guid taskId = GetEditData( e, out editMode );

                Task task = new Task();

                task.Name = nameTextField.Text.Trim();

                // The name is trimmed first, so a name made only of spaces is rejected as empty.
                if( string.IsNullOrEmpty( task.Name ) )
                    throw new InformationException( "The task name cannot be empty" );

                // bool.Parse accepts only "true" or "false", ignoring case, and throws for
                // anything else. The negated value is passed to the save calls.
                bool draft = bool.Parse( e.ExtraParams["draft"] );

                task.TaskType = TaskType.LogsExport;
                schedule.OnOK(task);
                task.Configuration = new TaskConfiguration()
                {
                    Scope = ContainerType.Organizational
                };

                // The settings control writes its values into the task after the schedule and a
                // fresh configuration have been set.
                taskSettings.UpdateTask( task );

                using( DataHelper db = new DataHelper() )
                {
                    db.BeginTransaction();

                    bool saved;

                    if( editMode )
                    {
                        task.ID = taskId;

                        saved = TasksDataHandler.UpdateTask( db, task, !draft );
                    }
                    else
                    {
                        saved = TasksDataHandler.CreateTask( db, task, taskId, !draft );
                        // Only newly created tasks send their ID back, read from the task after
                        // CreateTask has run.
                        e.ExtraParamsResponse["Id"] = task.ID.ToString();
                    }

                    // A failed save throws before CommitTransaction, so nothing from this request
                    // is committed.
                    if( !saved )
                        throw new InformationException( "Task saving failed." );

                    db.CommitTransaction();
                }

                e.ExtraParamsResponse["Name"] = task.Name;
                e.ExtraParamsResponse["Schedule"] = task.ScheduleToString();
                e.ExtraParamsResponse["Boundaries"] = task.BoundariesToString();
            }
            catch( Exception ex )
            {
                CooliteHelper.HandleException( ex, e );
            }
        }
    }
}
