using System.Collections.Generic;
using EvneNo.Server.Data.ServiceJobs;

namespace EvneNo.Services.Processing
{
	/// <summary>
	/// A queued job of a service: the service jobs that one job type runs.
	/// </summary>
	public abstract class JobItem : IJobItem
	{
		protected JobItem(JobTypes jobType)
		{
			JobType = jobType;
		}

		public JobTypes JobType { get; private set; }

		public abstract IEnumerable<IServiceJob> GenerateJobs();

		public virtual void OnAfterExecute()
		{
		}

		// a job type is queued once (ServiceProcessor.EnqueueJobs)
		public override bool Equals(object obj)
		{
			var item = obj as JobItem;
			return item != null && item.GetType() == GetType() && item.JobType == JobType;
		}

		public override int GetHashCode()
		{
			return JobType.GetHashCode();
		}
	}
}
