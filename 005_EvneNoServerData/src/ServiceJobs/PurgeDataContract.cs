using System.Runtime.Serialization;

namespace EvneNo.Server.Data.ServiceJobs
{
    /// <summary>
    /// Purges the rows of a table (match or log data) that the filter selects.
    /// </summary>
    [DataContract(Name = "PurgeData", Namespace = "http://www.evneno.com")]
    public class PurgeDataContract : ServiceJob
    {
        public PurgeDataContract()
        {
        }

        public PurgeDataContract(string table, string filter, bool excluded)
        {
            Table = table;
            Filter = filter;
            Excluded = excluded;
        }

        [DataMember]
        public string Table { get; private set; }

        [DataMember]
        public string Filter { get; private set; }

        /// <summary>
        /// True when the rows excluded from import are purged.
        /// </summary>
        [DataMember]
        public bool Excluded { get; private set; }

        public override JobTypes JobType
        {
            get { return JobTypes.DataPurging; }
        }

        public override string Info
        {
            get { return Table; }
        }
    }
}
