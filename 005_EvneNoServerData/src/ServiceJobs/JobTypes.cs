/*
 * Lists service job kinds as bit flags, one bit each from 0x01 to 0x80, so a set of kinds fits in
 * one value: Importing | Remapping is 0x30. The aliases reuse these bits, so LdapTags and
 * UtilitiesImport both test as ADSynchronization.
 */
using System;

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

        // Names the service processor uses for the same jobs
        UtilitiesImport = ADSynchronization,
        LdapTags = ADSynchronization,
        Reparse = DataPurging,
        CacheExpire = EndpointsStateUpdate,
        EndpointLifespan = EndpointsStateUpdate,
        TransactionRollup = ExportReport,
        ManualImportMatches = Importing,
        DataMiner = Remapping,
        MappingRefresh = Remapping,
        CacheEvaluateIndexed = RemoveEndpoints,
        CachePurge = PruneEndpoints,
    }    
}
