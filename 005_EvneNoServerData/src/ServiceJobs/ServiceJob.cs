using System.Runtime.Serialization;

namespace EvneNo.Server.Data.ServiceJobs
{
    /// <summary>
    /// A job queued in the ServiceJobs table; its definition is the job itself, serialized and encrypted.
    /// </summary>
    [DataContract(Namespace = "http://www.evneno.com")]
    public abstract class ServiceJob : IServiceJob
    {
        public abstract JobTypes JobType { get; }

        /// <summary>
        /// A short description shown with the queued job.
        /// </summary>
        public virtual string Info
        {
            get { return null; }
        }

        public virtual bool HasDefinition
        {
            get { return true; }
        }

        public virtual void Process(IServiceProcessor processor)
        {
        }
    }
}
