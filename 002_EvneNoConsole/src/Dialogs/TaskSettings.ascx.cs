/*
 * Settings panel for a scheduled task. On first load it binds the stop-task combo to three
 * StopTask values, each stored as its integer. UpdateFromTask copies a task's settings into the
 * controls, using None and unchecked when the task is null. The StopTask property parses the combo
 * value back, and UpdateTask writes both settings into the task's configuration.
 */
using System;
using System.Collections.Generic;
using System.Web.UI;
using Coolite.Ext.Web;
using EvneNo.ClientSettings.Core;
using EvneNo.Web;
using EvneNo.Scheduling;

namespace EvneNo.Console.Dialogs
{
	public partial class TaskSettings : UserControl
	{
		#region Life Cycle

		protected void Page_Load(object sender, EventArgs e)
		{
			if (!IsPostBack)
			{
				var values = new[] { 
					StopTask.None, 
					StopTask.ThisTask,
					StopTask.AllTasks
				};

				var texts = new[] { 
					"Do not stop any instances of EvneNo", 
					"Only stop the same task of EvneNo", 
					"Stop all instances of EvneNo" 
				};

				var items = new List<object>();
				// values and texts are parallel arrays, so index i pairs each label with its enum
				// value.
				for (int i = 0; i < values.Length; i++)
				{
					items.Add(new
					{
						Name = texts[i],
						Value = (int) values[i]
					});
				}

				stopTaskStore.DataSource = items;
				stopTaskStore.DataBind();
			}
		}
		#endregion Life Cycle

		public void UpdateFromTask(Task task)
		{
			if (task != null)
			{
				stopTaskComboBox.SelectedItem.Value = ((int) task.Configuration.StopTask).ToString();
				userContextCheckBox.Checked = task.Configuration.RunInUserContext;
			}
			else
			{
				stopTaskComboBox.SelectedItem.Value = ((int)StopTask.None).ToString();
				userContextCheckBox.Checked = false;
			}
		}

		public StopTask StopTask
		{
			get { return (StopTask)Int32.Parse(stopTaskComboBox.SelectedItem.Value); }
		}

		public void UpdateTask(Task task)
		{
			task.Configuration.StopTask = StopTask;
			task.Configuration.RunInUserContext = userContextCheckBox.Checked;
		}
	}
}
