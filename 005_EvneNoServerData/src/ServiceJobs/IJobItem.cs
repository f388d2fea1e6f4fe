/*
 * Yields service jobs, reports their JobTypes flags and offers an after-execution hook.
 */
using System.Collections.Generic;

namespace EvneNo.Server.Data.ServiceJobs
{
    public interface IJobItem
    {
        IEnumerable<IServiceJob> GenerateJobs();
        JobTypes JobType { get; }        
        void OnAfterExecute();        
    }
}
