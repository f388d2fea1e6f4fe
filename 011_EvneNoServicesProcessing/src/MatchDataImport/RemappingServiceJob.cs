/*
 * Applies pending endpoint remappings. All mappings are loaded in one transaction. Each one is
 * then remapped by a stored procedure and cleared in its own transaction, so mappings finished
 * before a stop or a failure stay committed.
 */
using System;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.ServiceJobs;

namespace EvneNo.Services.Processing.MatchDataImport
{
	/// <summary>
	/// A scheduled service job. Remap For Search Result will be automatically updated
	/// </summary>
	class RemappingServiceJob : IServiceJob
	{
        private const string SpRemap = "Import_Remap";

		public void Process(IServiceProcessor processor)
		{
            try
            {
                Mappings mappings;
                using (DataHelper db = new DataHelper())
                {
                    db.BeginTransaction();
                    mappings = new Mappings(db, true);
                    db.CommitTransaction();
                    foreach (var mapping in mappings)
                    {
                        // Stop is checked before each mapping, so a mapping that has started is
                        // carried through before the job stops.
                        if (processor.IsStop)
                            break;
                        db.BeginTransaction();
                        db.ExecuteStoredProcedure(RemappingServiceJob.SpRemap, new object[] { mapping.Location, mapping.Endpoint, mapping.MappedEndpoint.Id,                            
							(int)LocationType.Processed, (int)LocationType.ExtractedName, (int)LocationType.ExtractedIP, (int)LocationType.Mapped });
                        mapping.ClearRemap(db);
                        db.CommitTransaction();
                    }
                }
            }
            catch (Exception e)
            {
                // Any failure ends the whole run. It is logged rather than rethrown, so the caller
                // sees the job as finished.
                var log = LogHelper.CreateGeneralLog();
                log.AddExceptionContext(e);
                log.LogError("Exception occurred while performing remapping.");
            }
		}
	}
}
