using System;
using EvneNo.Server.Common.Security;

namespace EvneNo.Server.Data.ServiceJobs
{
    [Flags]
    public enum JobTypes
    {
        None = 0,
        ADSynchronization = 0x01,
        DataPurging = 0x02,
        EndpointsStateUpdate = 0x04,
        ExportReport = 0x08,        
        Importing = 0x10,
        Remapping = 0x20,
        RemoveEndpoints = 0x40,
        PruneEndpoints = 0x80,
    }    
}
