/*
 * A unit of work that runs against a processor the caller supplies.
 */
namespace EvneNo.Server.Data.ServiceJobs
{
    public interface IServiceJob
    {
        void Process(IServiceProcessor processor);    
    }
}
