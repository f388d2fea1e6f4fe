/*
 * Exposes a stop flag that jobs given this processor can read.
 */
namespace EvneNo.Server.Data.ServiceJobs
{
    public interface IServiceProcessor
    {
        bool IsStop { get; } 
    }
}
