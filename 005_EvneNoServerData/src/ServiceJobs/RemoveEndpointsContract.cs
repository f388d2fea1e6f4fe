/*
 * A queued service job that deletes a list of endpoints with their data. The constructor keeps the
 * ids and names, and Info shows the names joined by commas. Process opens a DataHelper and passes
 * the ids to EndpointsDataHandler.RemoveEndpoints, with a callback that reads the processor's stop
 * flag.
 */
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using EvneNo.Server.Data.Processing;

namespace EvneNo.Server.Data.ServiceJobs
{
    /// <summary>
    /// Removes endpoints with all their data.
    /// </summary>
    [DataContract(Name = "RemoveEndpoints", Namespace = "http://www.evneno.com")]
    public class RemoveEndpointsContract : ServiceJob
    {
        public RemoveEndpointsContract()
        {
        }

        /// <param name="endpoints">The endpoints' ids and names.</param>
        public RemoveEndpointsContract(IEnumerable<IntStringPair> endpoints)
        {
            // ToList copies the sequence, so the stored list no longer depends on the caller's; a
            // null argument throws here.
            Endpoints = endpoints.ToList();
        }

        [DataMember]
        public List<IntStringPair> Endpoints { get; private set; }

        public override JobTypes JobType
        {
            get { return JobTypes.RemoveEndpoints; }
        }

        public override string Info
        {
            get { return Endpoints.Join(", ", endpoint => endpoint.Second); }
        }

        public override void Process(IServiceProcessor processor)
        {
            using (var db = new DataHelper())
            {
                EndpointsDataHandler.RemoveEndpoints(db, Endpoints.Select(endpoint => endpoint.First).ToList(), () => processor.IsStop);
            }
        }
    }
}
