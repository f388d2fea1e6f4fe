using System;
using System.Collections.Generic;
using System.Data.SqlClient;

using EvneNo.Server.Data;

namespace EvneNo.ServerService
{
    /// <summary>
    /// Watches a table for changes by SQL Server query notifications.
    /// </summary>
    /// <remarks>
    /// The PostgreSQL database offers no query notifications: the helper never becomes initialized, so the processor
    /// drops it and reads the schedules again every SchedulesRefresh seconds.
    /// </remarks>
    public class SqlDependencyHelper : IDisposable
    {
        public event OnChangeEventHandler OnChange;

        public bool Initialized
        {
            get { return false; }
        }

        public void Start()
        {
        }

        public void StartListening(DbTable table, List<string> columns)
        {
        }

        public void Dispose()
        {
        }
    }
}
