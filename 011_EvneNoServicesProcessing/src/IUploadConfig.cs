using System;
using System.Threading;
using System.Timers;
using EvneNo.Server.Data;
using System.Data.SqlClient;
using EvneNo.Server.Data.ServiceJobs;
using Timer = System.Timers.Timer;
using EvneNo.Server.Data.Account;
using EvneNo.Server.Data.Common;
using Common;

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
