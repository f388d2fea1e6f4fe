/*
 * Exposes a settable Guid Id and a read-only FilePath; ServiceProcessor passes it to ImportJobItem
 * for manual match imports.
 */
using System;
using System.Threading;
using System.Timers;
using EvneNo.Server.Data;
using System.Data.SqlClient;
using EvneNo.Server.Data.ServiceJobs;
using Timer = System.Timers.Timer;

namespace EvneNo.Services.Processing
{
    public interface IUploadConfig
    {
        Guid Id
        {
            get;
            set;
        }

        String FilePath
        {
            get;
        }
    }
}
