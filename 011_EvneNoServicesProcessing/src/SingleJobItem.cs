/*
 * Maps a job type to a single service job instance.
 */
using System.Collections.Generic;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Services.Processing.MatchDataImport;

namespace EvneNo.Services.Processing
{
	public class SingleJobItem : JobItem
	{
		public SingleJobItem(JobTypes jobType)
			: base(jobType)
		{}
		
		/// <summary>
		/// Virtual so that subclasses can change the mapping. Types other than the four listed
		/// throw.
		/// </summary>
		protected virtual IServiceJob CreateJobInternal()
		{
			switch (JobType)
			{				
				case JobTypes.MappingRefresh:
					return new RemappingServiceJob();

				case JobTypes.LdapTags:
					return new LdapTagsServiceJob();

				case JobTypes.EndpointLifespan:
					return new EndpointsStateUpdateServiceJob();

				case JobTypes.PruneEndpoints:
					return new PruneEndpointsServiceJob();

				default:
					throw new System.ApplicationException("Unexpected Job Type.");
			}
		}
		
		override public IEnumerable<IServiceJob> GenerateJobs()
		{
			// Because this is an iterator, the job is created only when the sequence is
			// enumerated, so an unsupported job type throws at that point.
			yield return CreateJobInternal();
		}
	}
}
