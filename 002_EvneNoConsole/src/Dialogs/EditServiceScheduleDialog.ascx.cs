/*
 * Shows the dialog for a new or a stored service schedule and saves it. Before the dialog shows,
 * it loads the stored schedule's definition and job type when "id" is a positive number; otherwise
 * it preselects the first schedulable job type. On OK it checks the job type against the
 * schedulable list and fills a new ServiceSchedule from the schedule control. Then, in one
 * transaction, it either updates the job's type and the schedule's definition, or inserts a job
 * and then a schedule that points to it.
 */
using System;
using System.Linq;
using System.Web.UI;
using Coolite.Ext.Web;
using EvneNo.Console.Web;
using EvneNo.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Console.Dialogs
{
	/// <summary>
	/// Adds or edits a schedule of a server service job (parameter "id": the schedule to edit, none to add one).
	/// </summary>
	public class EditServiceScheduleDialog : UserControl
	{
		protected Store jobTypesStore;
		protected ComboBox jobTypeComboBox;
		protected ScheduleControl schedule;
		protected Window dialog;
		protected Button okButton;
		protected Hidden mode;

		/// <summary>
		/// The jobs the server service runs on a schedule without a definition of their own.
		/// </summary>
		private static readonly JobTypes[] ScheduledJobTypes =
			{ JobTypes.ADSynchronization, JobTypes.EndpointsStateUpdate, JobTypes.Remapping, JobTypes.PruneEndpoints };

		protected void Page_Load(object sender, EventArgs e)
		{
			if (!IsPostBack)
			{
				// Each entry pairs a job type's display name with its numeric value, which the
				// combo box posts back.
				jobTypesStore.DataSource = ScheduledJobTypes.Select(type => new { Name = EnumUtility.GetNameFromValue(type), Value = (int)type }).ToList();
				jobTypesStore.DataBind();
			}
		}

		private static int? GetScheduleId(AjaxEventArgs e)
		{
			int id;
			// A missing, non-numeric, zero or negative "id" gives null, which means adding: "7"
			// gives 7 and "0" gives null.
			return int.TryParse(e.ExtraParams["id"], out id) && id > 0 ? id : (int?)null;
		}

		protected void DialogOnBeforeShow(object sender, AjaxEventArgs e)
		{
			try
			{
				WebHelper.Authorization.Verify(Permission.ManageServiceSettings);

				ServiceSchedule serviceSchedule = null;
				var id = GetScheduleId(e);
				if (id.HasValue)
				{
					var select = new SqlSelect(DbSchema.ServiceSchedules);
					// The join returns the job type of the schedule's job in the same row as the
					// schedule's definition.
					select.Joins.Add(new SqlJoin(DbSchema.ServiceJobs, DbSchema.ServiceSchedules.ServiceJobId, DbSchema.ServiceJobs.Id));
					select.AddField(DbSchema.ServiceSchedules.Definition);
					select.AddField(DbSchema.ServiceJobs.Type);
					select.Where.Add(DbSchema.ServiceSchedules.Id, SqlComparisonOperator.Equals, id.Value);

					using (var db = new DataHelper())
					using (var reader = new RowReader(select, System.Data.CommandBehavior.SingleRow, db))
					{
						if (!reader.Read())
							throw new InformationException("The schedule was not found.");

						serviceSchedule = ServiceSchedule.FromXmlString(reader.GetString(0));
						// Column 1 is the job type, which the combo box holds as a number in text.
						jobTypeComboBox.SelectedItem.Value = reader.GetInt(1).ToString();
					}

					dialog.Title = "Edit Schedule";
					okButton.Text = "Apply";
				}
				else
				{
					jobTypeComboBox.SelectedItem.Value = ((int)ScheduledJobTypes[0]).ToString();
					dialog.Title = "Add Schedule";
					okButton.Text = "Add";
				}

				// This is the stored schedule when editing and null when adding.
				schedule.OnBeforeShow(serviceSchedule);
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
				WebHelper.Authorization.Verify(Permission.ManageServiceSettings);

				var jobType = (JobTypes)int.Parse(jobTypeComboBox.SelectedItem.Value);
				// The value comes back from the client, so only the listed types are accepted.
				if (!ScheduledJobTypes.Contains(jobType))
					throw new InformationException("The job type cannot be scheduled.");

				var serviceSchedule = new ServiceSchedule();
				schedule.OnOK(serviceSchedule);

				using (var db = new DataHelper())
				{
					db.BeginTransaction();

					var id = GetScheduleId(e);
					if (id.HasValue)
					{
						var jobIdSelect = new SqlSelect(DbSchema.ServiceSchedules);
						jobIdSelect.AddField(DbSchema.ServiceSchedules.ServiceJobId);
						jobIdSelect.Where.Add(DbSchema.ServiceSchedules.Id, SqlComparisonOperator.Equals, id.Value);

						var updateJob = new SqlUpdate(DbSchema.ServiceJobs);
						updateJob.AddField(DbSchema.ServiceJobs.Type, (int)jobType);
						// The job row is found through the schedule's ServiceJobId, which the
						// select above reads.
						updateJob.Where.Add(DbSchema.ServiceJobs.Id, SqlComparisonOperator.Equals, db.ExecuteIntScalar(jobIdSelect));
						db.ExecuteNonQuery(updateJob);

						var updateSchedule = new SqlUpdate(DbSchema.ServiceSchedules);
						updateSchedule.AddField(DbSchema.ServiceSchedules.Definition, serviceSchedule.ToXmlString());
						updateSchedule.Where.Add(DbSchema.ServiceSchedules.Id, SqlComparisonOperator.Equals, id.Value);
						db.ExecuteNonQuery(updateSchedule);
					}
					else
					{
						var insertJob = new SqlInsert(DbSchema.ServiceJobs);
						insertJob.AddField(DbSchema.ServiceJobs.Timestamp, SqlHelper.GetDateFullString(DateTime.Now));
						insertJob.AddField(DbSchema.ServiceJobs.Type, (int)jobType);
						// The insert also returns the new job ID, which the schedule row then
						// stores as its ServiceJobId, so the job must be inserted first.
						insertJob.AddSelectId = true;

						var insertSchedule = new SqlInsert(DbSchema.ServiceSchedules);
						insertSchedule.AddField(DbSchema.ServiceSchedules.Definition, serviceSchedule.ToXmlString());
						insertSchedule.AddField(DbSchema.ServiceSchedules.ServiceJobId, db.ExecuteIntScalar(insertJob));
						db.ExecuteNonQuery(insertSchedule);
					}

					// Both writes of either branch are committed together.
					db.CommitTransaction();
				}
			}
			catch (Exception ex)
			{
				CooliteHelper.HandleException(ex, e);
			}
		}
	}
}
