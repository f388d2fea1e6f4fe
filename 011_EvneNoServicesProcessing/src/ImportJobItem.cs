/*
 * Yields a single UploadProcessor, built from the upload settings passed to the constructor, each
 * time its jobs are generated, under the Importing job type.
 */
using System.Collections.Generic;
using EvneNo.Server.Data.ServiceJobs;

namespace EvneNo.Services.Processing
{
	/// <summary>
	/// Imports the uploaded files.
	/// </summary>
	public class ImportJobItem : JobItem
	{
		private readonly IUploadConfig config;

		public ImportJobItem(IUploadConfig config)
			: base(JobTypes.Importing)
		{
			this.config = config;
		}

		public override IEnumerable<IServiceJob> GenerateJobs()
		{
			yield return new UploadProcessor(config);
		}
	}
}
